Option Strict On
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the FormClosed event of the Frm_Main control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.Windows.Forms.FormClosedEventArgs" /> instance containing the event data.</param>
    Private Sub Frm_Main_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' FormClosed is raised whatever the close reason, including a closing Windows session, so
        ' this is reached after every close that is not cancelled.
        Write_INI()
    End Sub

    ''' <summary>
    ''' Handles the Paint event of the Frm_Main control.
    ''' </summary>
    Private Sub Frm_Main_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' ======================================================================================
        ' Desc.:    REgle un problème d'affichage des contours
        ' ======================================================================================

        ' Taille du label sous le dessin
        Dim TailleDessin As Integer = Me.Grid_Dimensions.Top + Me.Grid_Dimensions.Height

        ' Stretches the picture down so its bottom edge lines up with the bottom of
        ' Grid_Dimensions. For example, with the grid at Top 300 and Height 200, and the picture
        ' at Top 40, the picture becomes 460 high. This is recomputed on every Paint of the form,
        ' so it follows any resize or layout change without needing a separate resize handler.
        Me.Img_ParamSection.Height = TailleDessin - Me.Img_ParamSection.Top

    End Sub


End Class
