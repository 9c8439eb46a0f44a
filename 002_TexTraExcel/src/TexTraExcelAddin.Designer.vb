Partial Class TexTraExcelAddin
End Class
