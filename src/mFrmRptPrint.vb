Imports System.Drawing.Printing
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

''' <summary>
''' Prints the captured report image ScreenImage.bmp as gintPrintType says: 1 a print preview, 2 straight
''' to the printer, 3 into the PDF file gobjCommDB.mstrCSV_Write_File_Name; then closes itself.
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One document serves both the preview and the direct print. Its PrintPage handler draws
    ''' mImage.
    ''' </summary>
    Private WithEvents mDoc As New PrintDocument
    Private mImage As Image

    Public Sub New()
        Me.Text = "印刷"
        Me.ClientSize = New Size(240, 40)
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>Where subScreenImage_Get saves the image.</summary>
    Private Function fncImage_Path() As String
        ' This path must match the one subScreenImage_Get saves to. With gintSYS_TYPE 0 it is the
        ' working directory; otherwise it is LOCALUSER\<user id>.
        If gobjCommDB.gintSYS_TYPE = 0 Then
            Return "ScreenImage.bmp"
        End If
        Return "LOCALUSER" & "\" & gobjCommDB.gstrUSER_ID & "\" & "ScreenImage.bmp"
    End Function

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Select Case gintPrintType
            Case 1
                ' mImage must be loaded before the dialog opens, because PrintPage reads it while
                ' the preview is rendered.
                mImage = Image.FromFile(fncImage_Path)
                Using dlg As New PrintPreviewDialog
                    dlg.Document = mDoc
                    ' Mono's preview toolbar only logs its print button: print from it here
                    For Each tlb As ToolBar In dlg.Controls.OfType(Of ToolBar)()
                        ' StandardPrintController prints without the progress dialog.
                        AddHandler tlb.ButtonClick, Sub(s, ev) If Equals(ev.Button.Tag, 0) Then mDoc.PrintController = New StandardPrintController : mDoc.Print()
                    Next
                    dlg.ShowDialog(Me)
                End Using
            Case 2
                mImage = Image.FromFile(fncImage_Path)
                ' An empty setting leaves PrinterName alone, so the default printer is used.
                If Len(gstrIniプリンター) > 0 Then
                    mDoc.PrinterSettings.PrinterName = gstrIniプリンター
                End If
                mDoc.Print()
            Case 3
                Dim pdf As New PdfDocument
                Dim page As PdfPage = pdf.AddPage()
                ' The page is sized to the image in points, so the image fills it at full size
                ' with no scaling.
                Using img As XImage = XImage.FromFile(fncImage_Path)
                    page.Width = XUnit.FromPoint(img.PointWidth)
                    page.Height = XUnit.FromPoint(img.PointHeight)
                    Using gfx As XGraphics = XGraphics.FromPdfPage(page)
                        gfx.DrawImage(img, 0, 0, img.PointWidth, img.PointHeight)
                    End Using
                End Using
                ' The path was chosen through the file dialog in subPDFFile_Out.
                pdf.Save(gobjCommDB.mstrCSV_Write_File_Name)
        End Select
        ' Image.FromFile keeps the bitmap file locked until the image is disposed. Disposing it
        ' here lets the next capture overwrite the file. In the PDF case mImage is Nothing.
        If mImage IsNot Nothing Then mImage.Dispose()
        Me.Close()
    End Sub

    ''' <summary>The image on one page, scaled to fit the margins.</summary>
    Private Sub mDoc_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles mDoc.PrintPage
        ' The smaller ratio keeps the aspect. For example, margins of 800x1000 with a 1600x1200
        ' image give min(0.5, 0.83) = 0.5, so the image is drawn at 800x600.
        Dim dblScale As Double = Math.Min(e.MarginBounds.Width / mImage.Width, e.MarginBounds.Height / mImage.Height)
        e.Graphics.DrawImage(mImage, e.MarginBounds.Left, e.MarginBounds.Top, CInt(mImage.Width * dblScale), CInt(mImage.Height * dblScale))
    End Sub
End Class
