' Stand-in for PowerPoint's object model (Microsoft.Office.Interop.PowerPoint), held in memory:
' presentations of slides of shapes (text boxes, tables, groups) with their tags. Presentations
' load and save as the plain text format of the host stand-in (Presentation.load / save, README).
' Only the members the add-in calls.
Imports System.IO
Imports System.Text
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    Public Class Application
        Public ReadOnly Property Presentations As New Presentations(Me)
        Public ReadOnly Property ActiveWindow As New DocumentWindow
        Public ReadOnly Property LanguageSettings As New LanguageSettings
        ''' <summary>What Slide.Copy put on the clipboard.</summary>
        Friend clipboard As Slide

        Public ReadOnly Property ActivePresentation As Presentation
            Get
                Return Presentations.Item(Presentations.Count)
            End Get
        End Property
    End Class

    Public Class DocumentWindow
        Public ReadOnly Property Selection As New Selection
    End Class

    Public Class Selection
        Public Property SlideRange As New SlideRange(New List(Of Slide))
    End Class

    Public Class Presentations
        Inherits Global.Microsoft.Office.StandIn.Items(Of Presentation)
        Private ReadOnly _app As Application

        Friend Sub New(ByVal app As Application)
            _app = app
        End Sub

        ''' <summary>
        ''' WithWindow is ignored here, so every presentation counts as windowed; in PowerPoint,
        ''' msoFalse opens it without a window.
        ''' </summary>
        Public Function Add(Optional ByVal WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            Dim prt As New Presentation(_app) With {.Name = "Presentation" & (list.Count + 1)}
            list.Add(prt)
            Return prt
        End Function

        Public Function Open(ByVal FileName As String) As Presentation
            Dim prt = Add()
            prt.load(FileName)
            Return prt
        End Function
    End Class

    Public Class Presentation
        Public ReadOnly Property Application As Application
        Public ReadOnly Property Slides As Slides
        Public Property Name As String
        ''' <summary>The folder of the file, without a trailing separator; "" before a save.</summary>
        Public Property Path As String = ""
        Public Property FullName As String

        Friend Sub New(ByVal app As Application)
            Application = app
            Slides = New Slides(Me)
        End Sub

        ''' <summary>Makes it the active presentation, the last of the list, its first slide selected.</summary>
        Public Sub Activate()
            Application.Presentations.list.Remove(Me)
            Application.Presentations.list.Add(Me)
            Application.ActiveWindow.Selection.SlideRange = New SlideRange(Slides.list.Take(1).ToList)
        End Sub

        ''' <summary>Reads the plain text form, a line an item: "slide" starts a slide; "text",
        ''' "shape", "table" and "group"/"end" add shapes; "row" adds a table row; "tag" tags the
        ''' last shape. Fields are TAB-separated, with \n \r \v \t \\ escaped.</summary>
        Public Sub load(ByVal file_path As String)
            Dim sld As Slide = Nothing
            Dim containers As New Stack(Of List(Of Shape))
            Dim last As Shape = Nothing
            For Each line As String In File.ReadAllLines(file_path, Encoding.UTF8)
                Dim f = line.Split(vbTab).Select(AddressOf unescape).ToArray
                Select Case f(0)
                    Case "slide"
                        sld = Slides.Add(Slides.Count + 1)
                        containers.Clear()
                        containers.Push(sld.Shapes.list)
                        Continue For
                    Case "end"
                        containers.Pop()
                        Continue For
                    Case "tag"
                        last.Tags.Add(f(1), f(2))
                        Continue For
                    Case "row"
                        last.Table.Rows.list.Add(New Row(last, f.Skip(1)))
                        Continue For
                End Select
                If f(0) = "" Then Continue For
                last = New Shape(sld) With {.HasTextFrame = f(0) = "text", .HasTable = f(0) = "table"}
                If f(0) = "group" Then last.Type = MsoShapeType.msoGroup
                If f.Length > 1 Then last.TextFrame.TextRange.Text = f(1)
                containers.Peek.Add(last)
                If f(0) = "group" Then containers.Push(last.GroupItems)
            Next
            FullName = IO.Path.GetFullPath(file_path)
            Name = IO.Path.GetFileName(file_path)
            Path = IO.Path.GetDirectoryName(FullName)
        End Sub

        Public Sub save(ByVal file_path As String)
            Dim sb As New StringBuilder
            For Each sld As Slide In Slides
                sb.Append("slide" & vbLf)
                For Each shp As Shape In sld.Shapes
                    write_shape(sb, shp)
                Next
            Next
            File.WriteAllText(file_path, sb.ToString, New UTF8Encoding(False))
        End Sub

        Private Shared Sub write_shape(ByVal sb As StringBuilder, ByVal shp As Shape)
            If shp.Type = MsoShapeType.msoGroup Then
                sb.Append("group" & vbLf)
                For Each s In shp.GroupItems
                    write_shape(sb, s)
                Next
                sb.Append("end" & vbLf)
            ElseIf shp.HasTable Then
                sb.Append("table" & vbLf)
                For Each r As Row In shp.Table.Rows
                    sb.Append("row" & String.Concat(r.Cells.list.Select(Function(c) vbTab & escape(c.Shape.TextFrame.TextRange.Text))) & vbLf)
                Next
            ElseIf shp.HasTextFrame Then
                sb.Append("text" & vbTab & escape(shp.TextFrame.TextRange.Text) & vbLf)
            Else
                sb.Append("shape" & vbLf)
            End If
            For i As Integer = 1 To shp.Tags.Count
                sb.Append("tag" & vbTab & escape(shp.Tags.Name(i)) & vbTab & escape(shp.Tags.Value(i)) & vbLf)
            Next
        End Sub

        Private Shared Function escape(ByVal s As String) As String
            Return s.Replace("\", "\\").Replace(vbTab, "\t").Replace(vbLf, "\n").Replace(vbCr, "\r").Replace(ChrW(11), "\v")
        End Function

        Private Shared Function unescape(ByVal s As String) As String
            Return System.Text.RegularExpressions.Regex.Replace(s, "\\(.)",
                Function(m) If(m.Value = "\t", vbTab, If(m.Value = "\n", vbLf, If(m.Value = "\r", vbCr, If(m.Value = "\v", ChrW(11), m.Groups(1).Value)))))
        End Function
    End Class

    Public Class Slides
        Inherits Global.Microsoft.Office.StandIn.Items(Of Slide)
        Private ReadOnly _prt As Presentation
        Private Shared _next_id As Integer = 256

        Friend Sub New(ByVal prt As Presentation)
            _prt = prt
        End Sub

        ''' <summary>
        ''' Layout is ignored, while PowerPoint requires it. Slide ids come from one shared counter
        ''' for all presentations, not from each presentation.
        ''' </summary>
        Public Function Add(ByVal Index As Integer, Optional ByVal Layout As Integer = 0) As Slide
            Dim sld As New Slide(_prt, _next_id)
            _next_id += 1
            list.Insert(Index - 1, sld)
            Return sld
        End Function

        ''' <summary>Inserts a copy of the slide on the clipboard at Index.</summary>
        Public Function Paste(Optional ByVal Index As Integer = -1) As SlideRange
            Dim sld = Add(If(Index < 1, list.Count + 1, Index))
            _prt.Application.clipboard.copy_to(sld)
            Return New SlideRange({sld}.ToList)
        End Function
    End Class

    Public Class SlideRange
        Inherits Global.Microsoft.Office.StandIn.Items(Of Slide)
        Public Sub New(ByVal slides As List(Of Slide))
            list.AddRange(slides)
        End Sub
    End Class

    Public Class Slide
        Public ReadOnly Property Parent As Presentation
        Public ReadOnly Property SlideID As Integer
        Public ReadOnly Property Shapes As New Shapes
        Public Property Design As Object
        Public Property ColorScheme As Object
        Public Property FollowMasterBackground As MsoTriState = MsoTriState.msoTrue
        Public Property DisplayMasterShapes As MsoTriState = MsoTriState.msoTrue
        Public ReadOnly Property Background As New ShapeRange

        Friend Sub New(ByVal prt As Presentation, ByVal id As Integer)
            Parent = prt
            SlideID = id
        End Sub

        Public ReadOnly Property SlideIndex As Integer
            Get
                Return Parent.Slides.list.IndexOf(Me) + 1
            End Get
        End Property

        Public Sub Delete()
            Parent.Slides.list.Remove(Me)
        End Sub

        Public Sub [Select]()
            Parent.Application.ActiveWindow.Selection.SlideRange = New SlideRange({Me}.ToList)
        End Sub

        ''' <summary>
        ''' Only a reference is kept, so later edits to this slide or its removal change what Paste
        ''' inserts. PowerPoint's clipboard holds a snapshot taken at Copy.
        ''' </summary>
        Public Sub Copy()
            Parent.Application.clipboard = Me
        End Sub

        ''' <summary>A copy right after this slide.</summary>
        Public Function Duplicate() As SlideRange
            Dim sld = Parent.Slides.Add(SlideIndex + 1)
            copy_to(sld)
            Return New SlideRange({sld}.ToList)
        End Function

        ''' <summary>
        ''' Only the shapes, Design and ColorScheme are carried over. Background,
        ''' FollowMasterBackground and DisplayMasterShapes stay at their defaults, unlike a
        ''' PowerPoint duplicate.
        ''' </summary>
        Friend Sub copy_to(ByVal sld As Slide)
            For Each shp In Shapes.list
                sld.Shapes.list.Add(shp.clone(sld))
            Next
            sld.Design = Design
            sld.ColorScheme = ColorScheme
        End Sub

        ''' <summary>A picture of the slide (blank here: nothing is rendered).</summary>
        Public Sub Export(ByVal FileName As String, ByVal FilterName As String, Optional ByVal ScaleWidth As Integer = 0, Optional ByVal ScaleHeight As Integer = 0)
            ' FilterName is ignored and the file is always PNG. A scale of 0 gives a 1-pixel side,
            ' where PowerPoint would use the slide's size.
            Using bmp As New System.Drawing.Bitmap(Math.Max(ScaleWidth, 1), Math.Max(ScaleHeight, 1))
                bmp.Save(FileName, System.Drawing.Imaging.ImageFormat.Png)
            End Using
        End Sub
    End Class

    Public Class Shapes
        Implements IEnumerable
        Friend ReadOnly list As New List(Of Shape)

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        ''' <summary>
        ''' Index is ignored and the returned range is new and tied to no shape, so setting its
        ''' properties changes nothing. PowerPoint returns the chosen shapes.
        ''' </summary>
        Public Function Range(Optional ByVal Index As Object = Nothing) As ShapeRange
            Return New ShapeRange
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.ToList.GetEnumerator
        End Function
    End Class

    ''' <summary>Shapes' and backgrounds' formatting, kept but not drawn.</summary>
    Public Class ShapeRange
        Public Property Visible As MsoTriState = MsoTriState.msoTrue
        Public ReadOnly Property Fill As New FillFormat
    End Class

    Public Class FillFormat
        Public Property Visible As MsoTriState = MsoTriState.msoTrue
        Public Property ForeColor As Object
        Public Property BackColor As Object
        Public Property Type As MsoFillType = MsoFillType.msoFillSolid
        Public Property TextureType As MsoTextureType
        Public Property PresetTexture As Integer
        Public Property Transparency As Single
        Public Property Pattern As Integer
        Public Property GradientColorType As MsoGradientColorType
        Public Property GradientStyle As Integer
        Public Property GradientVariant As Integer
        Public Property GradientDegree As Single
        Public Property PresetGradientType As Integer
        Public Property Picture As String

        Public Sub Solid()
            Type = MsoFillType.msoFillSolid
        End Sub

        Public Sub PresetTextured(ByVal texture As Integer)
            Type = MsoFillType.msoFillTextured : TextureType = MsoTextureType.msoTexturePreset : PresetTexture = texture
        End Sub

        Public Sub UserPicture(ByVal PictureFile As String)
            Type = MsoFillType.msoFillPicture : Picture = PictureFile
        End Sub

        Public Sub Patterned(ByVal value As Integer)
            Type = MsoFillType.msoFillPatterned : Pattern = value
        End Sub

        Public Sub OneColorGradient(ByVal Style As Integer, ByVal [Variant] As Integer, ByVal Degree As Single)
            Type = MsoFillType.msoFillGradient : GradientColorType = MsoGradientColorType.msoGradientOneColor
            GradientStyle = Style : GradientVariant = [Variant] : GradientDegree = Degree
        End Sub

        Public Sub TwoColorGradient(ByVal Style As Integer, ByVal [Variant] As Integer)
            Type = MsoFillType.msoFillGradient : GradientColorType = MsoGradientColorType.msoGradientTwoColors
            GradientStyle = Style : GradientVariant = [Variant]
        End Sub

        Public Sub PresetGradient(ByVal Style As Integer, ByVal [Variant] As Integer, ByVal PresetGradientType As Integer)
            Type = MsoFillType.msoFillGradient : GradientColorType = MsoGradientColorType.msoGradientPresetColors
            GradientStyle = Style : GradientVariant = [Variant] : Me.PresetGradientType = PresetGradientType
        End Sub
    End Class

    Public Class Shape
        Public ReadOnly Property Parent As Object
        Public Property Name As String
        ''' <summary>
        ''' Every shape starts as a text box, including those loaded as "table" or "shape"; in
        ''' PowerPoint a table's type is msoTable.
        ''' </summary>
        Public Property Type As MsoShapeType = MsoShapeType.msoTextBox
        Public Property HasTextFrame As Boolean
        Public Property HasTable As Boolean
        Private ReadOnly _text_frame As New TextFrame
        ''' <summary>As in PowerPoint, a table's frame holds no text frame: its cells' shapes do.</summary>
        Public ReadOnly Property TextFrame As TextFrame
            Get
                If HasTable Then Throw New InvalidOperationException("This shape has no text frame.")
                Return _text_frame
            End Get
        End Property
        Public ReadOnly Property Tags As New Tags
        Public ReadOnly Property GroupItems As New List(Of Shape)
        Public ReadOnly Property Table As Table

        Public Sub New(ByVal parent As Object)
            Me.Parent = parent
            Table = New Table
        End Sub

        Friend Function clone(ByVal parent As Object) As Shape
            Dim shp As New Shape(parent) With {.Name = Name, .Type = Type, .HasTextFrame = HasTextFrame, .HasTable = HasTable}
            shp._text_frame.TextRange.Text = _text_frame.TextRange.Text
            For i As Integer = 1 To Tags.Count
                shp.Tags.Add(Tags.Name(i), Tags.Value(i))
            Next
            For Each s In GroupItems
                shp.GroupItems.Add(s.clone(shp))
            Next
            For Each r As Row In Table.Rows
                shp.Table.Rows.list.Add(New Row(shp, r.Cells.list.Select(Function(c) c.Shape.TextFrame.TextRange.Text)))
            Next
            Return shp
        End Function
    End Class

    Public Class TextFrame
        Public ReadOnly Property TextRange As New TextRange
    End Class

    Public Class TextRange
        Public Property Text As String = ""
    End Class

    ''' <summary>Name/value pairs, 1-based; names are kept upper case and Add replaces.</summary>
    Public Class Tags
        Private ReadOnly _names As New List(Of String)
        Private ReadOnly _values As New List(Of String)

        Public ReadOnly Property Count As Integer
            Get
                Return _names.Count
            End Get
        End Property

        Public ReadOnly Property Name(ByVal index As Integer) As String
            Get
                Return _names(index - 1)
            End Get
        End Property

        Public ReadOnly Property Value(ByVal index As Integer) As String
            Get
                Return _values(index - 1)
            End Get
        End Property

        Public Sub Add(ByVal Name As String, ByVal Value As String)
            Dim i = _names.IndexOf(Name.ToUpper)
            If i < 0 Then
                _names.Add(Name.ToUpper)
                _values.Add(Value)
            Else
                _values(i) = Value
            End If
        End Sub
    End Class

    Public Class Table
        Public ReadOnly Property Rows As New Rows
    End Class

    Public Class Rows
        Implements IEnumerable
        Friend ReadOnly list As New List(Of Row)

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator
        End Function
    End Class

    Public Class Row
        Public ReadOnly Property Cells As New CellRange

        Friend Sub New(ByVal table_shape As Shape, ByVal texts As IEnumerable(Of String))
            For Each t In texts
                Dim c As New Cell With {.Shape = New Shape(table_shape) With {.HasTextFrame = True}}
                c.Shape.TextFrame.TextRange.Text = t
                Cells.list.Add(c)
            Next
        End Sub
    End Class

    Public Class CellRange
        Implements IEnumerable
        Friend ReadOnly list As New List(Of Cell)

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator
        End Function
    End Class

    Public Class Cell
        Public Property Shape As Shape
    End Class

End Namespace
