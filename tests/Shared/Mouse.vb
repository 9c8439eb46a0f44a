''' <summary>
''' Left clicks as a control gets them from the X server under Mono: the press and the release are
''' two window messages, and what the press posts to the message queue runs before the release.
''' </summary>
Public Module Mouse

    ''' <summary>A left click at the middle of the rectangle of the control.</summary>
    Public Sub click(ByVal target As Control, ByVal rect As Drawing.Rectangle)
        Dim at As New IntPtr((rect.Y + rect.Height \ 2) << 16 Or (rect.X + rect.Width \ 2))
        ' WM_LBUTTONDOWN with the left button held, then WM_LBUTTONUP.
        For Each m In {Message.Create(target.Handle, &H201, New IntPtr(1), at), Message.Create(target.Handle, &H202, IntPtr.Zero, at)}
            GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {m})
            Application.DoEvents()
        Next
    End Sub

End Module
