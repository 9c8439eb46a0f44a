' Reads Excel state through the shared application object CommonInfo.APP_EXCEL: the current cell
' selection and a column letter's number, worked out from the active sheet.
Imports Microsoft.Office.Interop

Module ModuleExcelApp

    ''' <summary>Excelの選択範囲を返す。Rangeでなければ Nothing。</summary>
    Public Function get_selected_range() As Excel.Range
        If TypeName(CommonInfo.APP_EXCEL.Selection) <> "Range" Then
            Return Nothing
        End If
        Dim rng As Excel.Range = CType(CommonInfo.APP_EXCEL.Selection, Microsoft.Office.Interop.Excel.Range)
        If rng.Cells.Count = 0 Then
            Return Nothing
        End If

        Return rng
    End Function

    ''' <summary>カラム 記号から番号に変える。うまくいかなければ-1</summary>
    Public Function get_column_from_char(col_char As String) As Integer
        Dim column As Integer = 0
        Try
            ' Builds an A1 address on row 1, so "C" gives C1 and 3; input that forms no valid
            ' address throws and yields -1.
            column = CommonInfo.APP_EXCEL.ActiveSheet.range(col_char & "1").column
        Catch ex As Exception
            Return -1
        End Try
        Return column
    End Function
End Module
