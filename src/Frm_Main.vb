' Declares a Windows Forms window: its constructor and Dispose, the WithEvents controls that event
' procedures bind to, and the form-level fields that keep contour, mesh, section, drawing, zoom
' and expert-mode values for as long as the form lives. The constructor only runs
' InitializeComponent, so every control field stays Nothing until that call returns. Dispose
' releases the components container first, then always reaches the base Form disposal through
' Finally. The fields hold no logic here; they start at their initializers or at the type defaults
' of Visual Basic.
Imports SectionProperties

Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first: until it returns, every WithEvents control field is
    ''' Nothing, so any code placed before it that touches a control would throw a
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this method by default, so breakpoints
    ''' inside it are skipped when only user code is debugged.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally keeps base disposal from being skipped if releasing the container throws.
        Try
            ' disposing is False on the finalizer path, where other managed objects must not be
            ' touched, and components can be Nothing when the form holds no container, so both are
            ' checked before the call.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs whether or not the container release succeeded, so the window handle and the
            ' base Form resources are always released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Holds non-control components created with the form; the Dispose above releases it only when
    ''' disposing is True.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach event procedures to these fields by name; assigning a
    ''' new object to a field moves those handlers from the old object to the new one.
    ''' </summary>
    Friend WithEvents Btn_CalculateProperties As System.Windows.Forms.Button
    Friend WithEvents Img_Plot As System.Windows.Forms.PictureBox
    Friend WithEvents Btn_InitProperties As System.Windows.Forms.Button
    Friend WithEvents Grid_Properties As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Lst_NbTriUser As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Lbl4 As System.Windows.Forms.Label
    Friend WithEvents Lst_DataUnits As System.Windows.Forms.ComboBox
    Friend WithEvents CHk_DrawTriangles As System.Windows.Forms.CheckBox
    Friend WithEvents Dialog_OpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Grid_Dimensions As System.Windows.Forms.DataGridView
    Friend WithEvents Img_ParamSection As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Grid_Sections As System.Windows.Forms.DataGridView
    Friend WithEvents Btn_OKDimensions As System.Windows.Forms.Button
    Friend WithEvents BarreDeMenus As System.Windows.Forms.MenuStrip
    Friend WithEvents Menu_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_OpenContour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_SaveContour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Menu_Quitter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Options As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Quid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_ParamCalcul As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Language As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Chk_DessinAvecCotation As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Menu_Tools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_ImportGEO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_ExportGEO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_PrintResults As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_ParametresProjet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Dialog_SaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Menu_ExportInfosContour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_NewVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Txt_yU As System.Windows.Forms.TextBox
    Friend WithEvents Txt_zU As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Txt_AlphaU As System.Windows.Forms.TextBox
    Friend WithEvents Grp_Infos As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_RepereUtilisateur As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_RepereInitial As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ANP As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CentresGS As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ReperePrincipal As System.Windows.Forms.CheckBox
    Friend WithEvents Grp_ParamCalcul As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Lbl_UnitzU As System.Windows.Forms.Label
    Friend WithEvents Lbl_UnityU As System.Windows.Forms.Label
    Friend WithEvents Menu_Elem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Elem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_RedBandWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_LangF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Lbl_NbNoeudsElem As System.Windows.Forms.Label
    Friend WithEvents Lbl_ReduceBand As System.Windows.Forms.Label
    Friend WithEvents Cdr_SectionParametree As System.Windows.Forms.GroupBox
    Friend WithEvents Frame_DessinSection As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_FichierContour As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Btn_ContourChemin As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Btn_Help_Section As System.Windows.Forms.Button
    Friend WithEvents Btn_Help_Dessin As System.Windows.Forms.Button
    Friend WithEvents Btn_Help_Contour As System.Windows.Forms.Button
    Friend WithEvents Btn_Help_Chemin As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Btn_Help_Properties As System.Windows.Forms.Button
    Friend WithEvents img_Expert As System.Windows.Forms.PictureBox
    Friend WithEvents Col_Dimensions As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Valeur As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Units As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_PropDef As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_PropName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_PropVal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_PropUnit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Lbl_ForFrmMainAutoSize As System.Windows.Forms.Label
    Friend WithEvents Menu_ExportProprietes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_DiscrétisationDesArcs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Densité1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Densité2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Densité3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Densité4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_NewVersionAuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_NewVersionNow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents Lbl_InfoTri As System.Windows.Forms.Label
    Friend WithEvents Menu_LangUK As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox

    '-----------------------Variables "MODE EXPERT"--------------------------'

    'Type d'élément
    Public NDC_nbtriangles As Integer = 0
    ''' <summary>
    ''' Both counters start at 0, while NDC_dataunit and NDC_CPU below have no initializer and so
    ''' start as Nothing and 0.
    ''' </summary>
    Public NDC_nbnoeuds As Integer = 0
    Public NDC_dataunit As String
    Public NDC_CPU As Integer
    Public NDC_Mesh As STR_MESH = Nothing
    Public NDC_TypeElem As Integer = 0
    ''' <summary>
    ''' Boolean with no initializer, so it starts False.
    ''' </summary>
    Public NDC_RedBandWidth As Boolean
    ''' <summary>
    ''' One Dim line gives all three names the String type; each starts as Nothing, so code that
    ''' reads them before any assignment gets Nothing, not an empty string.
    ''' </summary>
    Public NDC_yU, NDC_zU, NDC_AlphaU As String
    '----------------------------------------------

    Private MySectionShape As Enu_SectionShape

    ''' <summary>
    ''' In a Dim list every name takes the trailing type, so x and y are both Single() and segor and
    ''' segex are both Short(); all four arrays start as Nothing and must be allocated before any
    ''' element is read or written.
    ''' </summary>
    Dim x, y As Single()
    Dim segor, segex As Short()
    '-----------------------NOUVELLES VARIABLES--------------------------------'

    Public contour As STR_CONTOUR
    Public mesh As STR_MESH
    ''' <summary>
    ''' Public, so any code holding a reference to the form can read or replace it, not only the
    ''' form itself.
    ''' </summary>
    Public section As STR_SECTION
    Public mesh_save As STR_MESH


    ''' <summary>
    ''' A Short holds at most 32767, which bounds how large a stored index can be.
    ''' </summary>
    Private index_section As Short  'index du numéro de section (lst_NbTriUser)
    ''' <summary>
    ''' Per its comment, this flag stops the data table from being rebuilt on each index change; it
    ''' starts False, so that suppression is off until the flag is set.
    ''' </summary>
    Private jumpbuild As Boolean    'Pour empêcher le formatage de la table de données à chaque changement d'index
    Private previousindex As Short

    Public indicestitres As String
    Public nbproperties As Short
    ''' <summary>
    ''' The four arrays are declared without bounds, so each is Nothing until ReDim or an assignment
    ''' gives it elements; indexing one earlier throws.
    ''' </summary>
    Public propdef(), propname(), propval(), propunit() As String
    Private jumpgridpropinit As Boolean

    '-----------Variables propres à la manipulation de l'image------------------------

    Private Zoom As Double = 1
    ''' <summary>
    ''' With Zoom at 1 just above and both shifts at 0, the first view state is unscaled and
    ''' unshifted.
    ''' </summary>
    Private ShiftX As Double = 0
    Private ShiftY As Double = 0
    Private MyParAff As STR_PLOT
    Private ZoomRect As STR_RECTANGLEZ
    Private selection As STR_RECTANGLEF

    Private drawcotation As Boolean
    Private drawtriangles As Boolean

    ''' <summary>
    ''' This flag and the two like it below start False, so nothing is marked for drawing until code
    ''' sets them.
    ''' </summary>
    Private draw_ImgPlot As Boolean = False
    Public cotation As STR_COTATION
    Private mydrawing As STR_DRAWING
    Private survolImgPlot As Boolean
    ''' <summary>
    ''' SolidBrush is IDisposable, so every brush stored in this array holds a GDI+ resource until
    ''' that brush is disposed.
    ''' </summary>
    Private TriFillBrush As SolidBrush() 'pour l'appel à Drawing

    Private draw_ImgParamSection As Boolean = False
    Public contour_param As STR_CONTOUR
    Public mesh_param As STR_MESH
    Public cotation_param As STR_COTATION
    Private mydrawing_param As STR_DRAWING
    Private axesandpoints As STR_AXESANDPOINTS
    Private pointswithtexts As STR_POINTSWITHTEXTS
    ''' <summary>
    ''' Boolean with no initializer, so it starts False like the other draw flags.
    ''' </summary>
    Private draw_axesandpoints As Boolean

    ''' <summary>
    ''' All three are Double and start at 0.
    ''' </summary>
    Public yU, zU, alphaU As Double

    Private draw_Img As Boolean = False
    Private milliseconds As Integer

    Private fileinit As String
    '-----------------------------------------------------------------------------------
    Private jumpout As Boolean
    ''' <summary>Vérifie si la version est à jour</summary>
    ''' <remarks>Variable "One Shot" = true --> n'est exécutée qu'1 fois</remarks>
    Private ctrlversiondone As Boolean = False

    ''' <summary>Valeur du champ standarddimension avant sauvegarde dans MainConfig</summary>
    Private previousdimension As String
    ''' <summary>NOM PRINCIPAL DES FICHIERS sauvegardés temporairement dans ProTools</summary>
    ''' <remarks>Ex : temp.prefs, temp.contour, temp.mesh etc.</remarks>
    Private Const WORKCONTOURNAME As String = "temp" 'temp

    '''<summary>Arret du calcul --> bouton OK --> btn_OKDimensions_Click</summary>
    Private stopcalcul As Boolean = False


    ''' <summary>
    ''' Starts as Nothing, unlike the string fields below that are given explicit values.
    ''' </summary>
    Private previousdataunit As String
    ''' <summary>
    ''' These three start as empty strings, not Nothing, so string methods called on them before any
    ''' assignment do not throw.
    ''' </summary>
    Private sectionfilename As String = ""
    Private workdirectory As String = ""
    Private workdirectoryGEO As String = ""
    ''' <summary>
    ''' Declared as a field rather than a Const, so it can be reassigned at run time; it starts as
    ''' "mm".
    ''' </summary>
    Private DEFAULTDATAUNIT As String = "mm"

End Class
