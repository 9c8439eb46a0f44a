Imports Xunit

Public Class FormsTests

    <Fact>
    Public Sub 各画面がリソースから組み立てられて開く()
        Dialogs.watch()
        Dim forms As Form() = {New TexTraWord.FormAPI設定, New TexTraWord.FormAPI設定_パス設定(True), New TexTraWord.FormProgress,
                               New TexTraWord.FormWeb検索設定, New TexTraWord.Form登録_対訳, New TexTraWord.Form検索_対訳辞書, New TexTraWord.FormPDF読込み}
        For Each f In forms
            f.Show()
            Application.DoEvents()
            Assert.False(String.IsNullOrEmpty(f.Text), f.Name)
            For Each c As Control In f.Controls
                Assert.True(c.Width > 0 AndAlso c.Height > 0, f.Name & "." & c.Name)
            Next
            f.Close()
        Next
    End Sub

End Class
