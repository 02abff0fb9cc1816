''' <summary>
''' Aperçu et impression de la note de calcul MyNote.
''' </summary>
Public Class Frm_NoteCalcul
    Inherits Form

    Private WithEvents Btn_Precedente As New ToolStripButton("< Page précédente")
    Private WithEvents Btn_Suivante As New ToolStripButton("Page suivante >")
    Private ReadOnly Lbl_Page As New ToolStripLabel
    Private WithEvents Lst_Zoom As New ToolStripComboBox
    Private WithEvents Btn_Imprimer As New ToolStripButton("Imprimer...")
    Private WithEvents Btn_Fermer As New ToolStripButton("Fermer")
    Private WithEvents Pnl_Page As New Panel
    Private ReadOnly Img_Page As New PictureBox
    Private WithEvents Document As New Printing.PrintDocument
    ''' <summary>
    ''' NumPage is the page shown in the preview and starts at 1. Only the two page buttons change
    ''' it, and AffichePage enables them only when the next value stays within 1 to
    ''' MyNote.NombrePages.
    ''' </summary>
    Private NumPage As Integer = 1
    ''' <summary>
    ''' PageImprimee counts the pages already sent to the printer. BeginPrint resets it, so each
    ''' print job starts again at page 1.
    ''' </summary>
    Private PageImprimee As Integer

    Public Sub New()
        Text = "Note de calcul"
        Size = New Size(900, Math.Min(960, Screen.PrimaryScreen.WorkingArea.Height))
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        Lst_Zoom.DropDownStyle = ComboBoxStyle.DropDownList
        Lst_Zoom.Items.AddRange(New Object() {"Page entière", "100 %", "150 %"})
        Dim Barre As New ToolStrip
        Barre.Items.AddRange(New ToolStripItem() {Btn_Precedente, Lbl_Page, Btn_Suivante, New ToolStripSeparator, Lst_Zoom, New ToolStripSeparator, Btn_Imprimer, Btn_Fermer})
        Pnl_Page.Dock = DockStyle.Fill
        Pnl_Page.AutoScroll = True
        Pnl_Page.BackColor = Color.Gray
        Img_Page.Location = New Point(10, 10)
        Pnl_Page.Controls.Add(Img_Page)
        Controls.Add(Pnl_Page)
        ' The toolbar is added after the panel so that it takes its top strip first, and the
        ' filling panel then gets only the space below it.
        Controls.Add(Barre)
        Document.DocumentName = Text
    End Sub

    Private Sub Frm_NoteCalcul_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setting the index raises SelectedIndexChanged, which draws the first page. This happens
        ' at Load, when the panel already has its size.
        Lst_Zoom.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Dessine la page NumPage dans une image : à la hauteur de la fenêtre (page entière) ou à
    ''' l'échelle choisie.
    ''' </summary>
    Private Sub AffichePage()
        Dim Largeur As Integer
        If Lst_Zoom.SelectedIndex = 0 Then
            ' This fits the page height into the panel, keeping a 10-pixel margin above and below,
            ' and gets the width from the height-to-width ratio also used for the bitmap.
            Largeur = CInt((Pnl_Page.ClientSize.Height - 20) / RAPPORTA4)
        Else
            ' An A4 page is 210 mm wide, which is about 794 px at 96 dpi. Index 1 gives a factor
            ' of 1, so 794 px, and index 2 gives a factor of 1.5, so 1191 px.
            Largeur = CInt(210 / 25.4 * 96 * (1 + (Lst_Zoom.SelectedIndex - 1) / 2))
        End If
        ' A very small or collapsed panel gives a tiny or negative width. The routine then stops
        ' without a new bitmap, and the previous image stays.
        If Largeur < 50 Then Exit Sub
        Dim Image As New Bitmap(Largeur, CInt(Largeur * RAPPORTA4))
        Using Gr As Graphics = Graphics.FromImage(Image)
            Gr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Gr.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            MyNote.DessinePage(Gr, NumPage, New RectangleF(0, 0, Image.Width, Image.Height))
        End Using
        ' The previous bitmap is disposed before it is replaced, so repeated redraws on resize or
        ' zoom do not pile up images.
        If Img_Page.Image IsNot Nothing Then Img_Page.Image.Dispose()
        Img_Page.Image = Image
        Img_Page.Size = Image.Size
        Lbl_Page.Text = "Page " & NumPage & " / " & MyNote.NombrePages
        Btn_Precedente.Enabled = NumPage > 1
        Btn_Suivante.Enabled = NumPage < MyNote.NombrePages
    End Sub

    Private Sub Btn_Precedente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Precedente.Click
        NumPage -= 1
        AffichePage()
    End Sub

    Private Sub Btn_Suivante_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Suivante.Click
        NumPage += 1
        AffichePage()
    End Sub

    Private Sub Lst_Zoom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lst_Zoom.SelectedIndexChanged
        AffichePage()
    End Sub

    Private Sub Pnl_Page_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pnl_Page.Resize
        ' Only the whole-page mode depends on the panel size. At fixed zoom the scrollbars absorb
        ' the resize.
        If Lst_Zoom.SelectedIndex = 0 Then AffichePage()
    End Sub

    ''' <summary>
    ''' Imprime toutes les pages sur l'imprimante choisie, en A4 quand elle le propose. Sans
    ''' imprimante, l'erreur du système est affichée.
    ''' </summary>
    Private Sub Btn_Imprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Imprimer.Click
        Try
            Using Dialogue As New PrintDialog
                Dialogue.Document = Document
                Dialogue.UseEXDialog = True
                If Dialogue.ShowDialog(Me) = DialogResult.OK Then
                    ' The last A4 size listed wins. If there is none, the printer's own paper size
                    ' stays.
                    For Each Format As Printing.PaperSize In Document.PrinterSettings.PaperSizes
                        If Format.Kind = Printing.PaperKind.A4 Then Document.DefaultPageSettings.PaperSize = Format
                    Next
                    Document.DefaultPageSettings.Landscape = False
                    ' Print raises BeginPrint, then PrintPage once per page, until HasMorePages is
                    ' False.
                    Document.Print()
                End If
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Text)
        End Try
    End Sub

    Private Sub Document_BeginPrint(ByVal sender As Object, ByVal e As Printing.PrintEventArgs) Handles Document.BeginPrint
        PageImprimee = 0
    End Sub

    Private Sub Document_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs) Handles Document.PrintPage
        ' The counter is incremented before drawing, so the first call draws page 1.
        PageImprimee += 1
        'L'origine de e.Graphics est le coin de la zone imprimable, pas celui de la feuille
        MyNote.DessinePage(e.Graphics, PageImprimee, New RectangleF(-e.PageSettings.HardMarginX, -e.PageSettings.HardMarginY, e.PageBounds.Width, e.PageBounds.Height))
        ' With 3 pages, the calls draw pages 1, 2 and 3, and the third call stops the job.
        e.HasMorePages = PageImprimee < MyNote.NombrePages
    End Sub

    Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
        Close()
    End Sub

    Private Sub Frm_NoteCalcul_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' The last preview bitmap is released here, since nothing else disposes it.
        If Img_Page.Image IsNot Nothing Then Img_Page.Image.Dispose()
        Img_Page.Image = Nothing
    End Sub

End Class
