Imports Microsoft.VisualBasic.Logging
Imports System.Data.SqlClient
Imports Microsoft.Office.Tools.Ribbon
Imports Office = Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel

Public Class RibbonTexTra


    Private Sub RibbonTexTra_Load(ByVal sender As System.Object, ByVal e As RibbonUIEventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Puts both language pairs back to the "→" direction.
    ''' </summary>
    Private Sub contents_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs)
        Me.btn_lang_changeEn_Ja.Label = "→"
        Me.btn_lang_changeJa_Ch.Label = "→"
    End Sub

    ''' <summary>
    ''' The arrow text is the only direction state here; each click flips it between "→" and "←".
    ''' </summary>
    Private Sub btn_lang_changeEn_Ja_Click(sender As Object, e As RibbonControlEventArgs) Handles btn_lang_changeEn_Ja.Click
        If Me.btn_lang_changeEn_Ja.Label = "→" Then
            Me.btn_lang_changeEn_Ja.Label = "←"
        Else
            Me.btn_lang_changeEn_Ja.Label = "→"
        End If
        ' Called after the label flip, so the new arrow already shows when the pair changes.
        Log.ChangeLangPair()
    End Sub

    Private Sub btn_lang_changeJa_Ch_Click(sender As Object, e As RibbonControlEventArgs) Handles btn_lang_changeJa_Ch.Click
        If Me.btn_lang_changeJa_Ch.Label = "→" Then
            Me.btn_lang_changeJa_Ch.Label = "←"
        Else
            Me.btn_lang_changeJa_Ch.Label = "→"
        End If
        Log.ChangeLangPair()
    End Sub

    Private Sub btnAPIwindow_Click(sender As Object, e As RibbonControlEventArgs) Handles btnAPIwindow.Click
        ' Opens a new modeless window on every click, so repeated clicks open several copies.
        Dim form1 As New API()
        form1.Show()
    End Sub

    Private Sub btnTerm_Click(sender As Object, e As RibbonControlEventArgs) Handles btnTerm.Click
        Dim form1 As New Term()
        form1.Show()
    End Sub

    Private Sub btnOthers_Click(sender As Object, e As RibbonControlEventArgs) Handles btnOthers.Click
        Dim form1 As New Others()
        form1.Show()
    End Sub
End Class
