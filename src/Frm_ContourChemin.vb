Partial Public Class Frm_ContourChemin

#Region "Variables privees"

    ''' <summary>
    ''' Zoom 1 with zero shifts is the unscaled, unshifted starting view.
    ''' </summary>
    Private Zoom As Double = 1
    Private ShiftX As Double = 0
    Private ShiftY As Double = 0

    Private globalview As Boolean

    Private MyParAff As STR_PLOT
    Private ZoomRect As STR_RECTANGLEZ
    Private selection As STR_RECTANGLEF
    Private PointsWithTexts As STR_POINTSWITHTEXTS
    Private Pointeurs() As PointF
    Private etapechanged As Short

    ''' <summary>
    ''' The explicit False initialisers match the Boolean default, so globalview, drawlignemoy and
    ''' draw_ImgChemin also start False.
    ''' </summary>
    Private jumpchange As Boolean = False

    Private contourfermé As Boolean = False
    Private jumpdraw As Boolean = False
    Private xchem() As Double
    Private ychem() As Double
    Private grid_save(,) As String
    Private sectionmince_save As Boolean
    Private epaisseur_save As String

    Private draw_ImgChemin As Boolean
    Private chemin_contour As SectionProperties.STR_CONTOUR
    Private chemin_mesh As SectionProperties.STR_MESH
    Private chemin_drawing As SectionProperties.STR_CONTOUR
    Private flechedirection As STR_COTATION
    Private repereYOZ As STR_FIXREPERE
    Private _contourchemfilename As String = ""
    Private chemin As STR_CHEMIN

    Private chemin_lignemoyenne As SectionProperties.STR_CONTOUR
    Private drawlignemoy As Boolean

    Private cheminSave As STR_CHEMIN
    Private chemin_contourSave As SectionProperties.STR_CONTOUR

    ''' <summary>
    ''' This is the only field here created with New at construction, while xchem, ychem, grid_save,
    ''' Pointeurs and PointeursSave stay Nothing until assigned.
    ''' </summary>
    Private traitementCheminSave As New PropSection.Contour.TraitementChemin
    Private chemin_lignemoyenneSave As SectionProperties.STR_CONTOUR
    Private PointeursSave() As STR_Pointeur

    Private CellEndEdit As Boolean = False
    Private contourvalide As Boolean = False

    Private checkdata As Boolean = False


    ''' <summary>
    ''' The value is kept as the text "5" rather than a number, the same String type as
    ''' epaisseur_save and the grid_save entries.
    ''' </summary>
    Private epaisseurdefaut As String = "5"
    Private rowtop As Short

    Private APPTITLE As String = Application.ProductName & " v" & Mid(Application.ProductVersion, 1, InStrRev(Application.ProductVersion, ".") - 1)

#End Region

    ''' <summary>
    ''' InitializeComponent must run first; every control field stays Nothing until it does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
