' Stand-in for Windows' Alt+PrintScreen (a part of the host that can't be had here): under Windows that key
' puts the image of the active window on the clipboard, where subScreenImage_Get reads it back. Mono's
' SendKeys takes no picture and its clipboard holds no image, so this class, in the root namespace, is found
' before the project-level import of System.Windows.Forms and hands back that image itself.
Public NotInheritable Class Clipboard
    ''' <summary>The program's window on top (the active form, else the last visible open form) as a Bitmap.</summary>
    Public Shared Function GetDataObject() As IDataObject
        Dim frm As Form = Form.ActiveForm
        If frm Is Nothing Then
            For Each frmOpen As Form In Application.OpenForms
                If frmOpen.Visible Then frm = frmOpen
            Next
        End If
        If frm Is Nothing Then Return New DataObject
        Dim bmp As New Bitmap(frm.Width, frm.Height)
        Using gr As Graphics = Graphics.FromImage(bmp)
            gr.CopyFromScreen(frm.Location, Point.Empty, frm.Size)
        End Using
        Return New DataObject(DataFormats.Bitmap, bmp)
    End Function
End Class
