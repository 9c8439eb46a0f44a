Imports Xunit
Imports TexTraWord.ModuleConstants

''' <summary>
''' The first ribbon tab must be named Tab1, and each language dropdown must select the pair saved
''' in the application settings.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub リボンが読み込まれ言語の一覧に保存した組が選ばれる()
        Dim ribbon = CType(Started.Loaded.Ribbon, TexTraWord.RibbonTexTra)
        ' The ribbon's load is raised by hand before any of its tabs or dropdowns are inspected.
        ribbon.RaiseLoad()
        Assert.Equal("Tab1", ribbon.Tabs(0).Name)
        ' The dropdown is expected to hold one item fewer than the Language enum has members.
        Assert.Equal([Enum].GetValues(GetType(Language)).Length - 1, ribbon.DropDownLang1.Items.Count)
        Assert.Equal(TexTraWord.My.Settings.lang_org, CInt(ribbon.DropDownLang1.SelectedItem.Tag))
        Assert.Equal(TexTraWord.My.Settings.lang_trans, CInt(ribbon.DropDownLang2.SelectedItem.Tag))
        Assert.False(String.IsNullOrEmpty(ribbon.ButtonTranslate.Label))
    End Sub

End Class
