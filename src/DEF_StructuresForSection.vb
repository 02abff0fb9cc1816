' Declares the value types that carry a cross-section through the program: the shape catalogue and
' path-building actions, the thin-walled geometry of points, lines, segments, contours and
' branches, the dimensioning and report data, and the layered drawing primitives with their
' display scaling. Nothing here has behaviour, so every rule about counts, indices and ordering is
' kept by the code that fills these types. Because they are structures, assigning one copies it.
' Reference-typed fields such as lists, arrays, pens, brushes and fonts are still shared between
' the copies.
Imports SectionProperties

Public Enum enu_LengthUnits
    mm
    cm
End Enum

''' <summary>
''' Members take the values 0 to 9 in declaration order. Inserting one in the middle renumbers all
''' the members after it and changes the meaning of any integer already stored for them.
''' </summary>
Friend Enum Enu_CheminAction
    Point_départ
    Segment_droit
    Segment_droit_vers_point
    Segment_droit_relatif
    Rotation
    Arc_de_cercle
    Branchement_départ
    Branchement_arrivée
    Fermer_chemin
    Fin_chemin
End Enum

Friend Enum Enu_CotationParam
    None
    Symbolic
    Real
End Enum

Public Structure STR_DOSSIERS
    Public installation As String
    Public configuration As String
    Public defaut As String
    Public data As String
    Public temp As String
End Structure

''' <summary>
''' The French names number the shapes from 0 (FichierContour) to 20 (CheminContour). Every member
''' after them is an alias that reuses one of those values rather than adding a shape. Aliases
''' compare equal to their target, so a Select Case that lists both ShapeIBeam and I_Bisymétrique
''' only ever runs the first branch. Enum.ToString on a shared value may return any of the names
''' that carry it, so text cannot be used to tell aliases apart.
''' </summary>
Friend Enum Enu_SectionShape
    FichierContour
    RectanglePlein
    I_Bisymétrique
    I_Monosymétrique
    Té_Symétrique
    II_Bisymétrique
    II_Monosymétrique
    RondPlein
    RondCreux
    RectangleCreuxArrondi
    CornièreAilesEgales
    CornièreAilesInégales
    I_BisymétriqueAvecRenfort
    I_BisymétriqueAvecSemelleAdditionnelle
    C_SymétriqueParallèle
    C_SymétriqueIncliné
    PolygonePlein
    PolygoneCreux
    Sigma
    SectionZ
    CheminContour
    ' Noms anglais (Frm_Main.8.vb) et Shape* (Frm_Main.13.vb) des mêmes formes
    Chemin = FichierContour
    Rectangle_full = RectanglePlein
    Circle_full = RondPlein
    Rectangle_cornerRounded = RectangleCreuxArrondi
    Circle_hole = RondCreux
    I_Bisymmetric = I_Bisymétrique
    I_Monosymmetric = I_Monosymétrique
    I_BisymmetricReinforce = I_BisymétriqueAvecRenfort
    Equal_angle = CornièreAilesEgales
    Unequal_angle = CornièreAilesInégales
    T_Symmetric = Té_Symétrique
    C_Symmetric = C_SymétriqueParallèle
    Z = C_SymétriqueIncliné
    I_BisymmetricWithAdditionalFlange = I_BisymétriqueAvecSemelleAdditionnelle
    II_Bisymmetric = II_Bisymétrique
    U_Monosymmetric = II_Monosymétrique
    ZH = SectionZ
    II_BisymmetricWithAdditionalFlange = CheminContour
    ShapeUnknowed = FichierContour
    ShapeRectangle = RectanglePlein
    ShapeSolidRound = RondPlein
    ShapeRoundedBox = RectangleCreuxArrondi
    ShapeHollowRound = RondCreux
    ShapeIBeam = I_Bisymétrique
    ShapeChannel = I_Monosymétrique
    ShapeIBeamWithStiffeners = I_BisymétriqueAvecRenfort
    ShapeAngles = CornièreAilesEgales
    ShapeUnequalAngles = CornièreAilesInégales
    ShapeT = Té_Symétrique
    ShapeCBeamEqualFlanges = C_SymétriqueParallèle
    ShapeCBeamSlopingFlanges = C_SymétriqueIncliné
    ShapeLBeam = I_BisymétriqueAvecSemelleAdditionnelle
    ShapeSym2BoxGird = II_Bisymétrique
    ShapeMonoSym2BoxGird = II_Monosymétrique
    ShapeSolidArbitrary = PolygonePlein
    ShapeHollowArbitrary = PolygoneCreux
    ShapeRoadPath = CheminContour
End Enum

Friend Enum Enu_TextLocation
    MiddleAbove
    MiddleBeneath
    Centre
    EndLeft
    EndRight
    Above
    Beneath
End Enum

Friend Enum Enu_TextOrientation
    Horizontal
    Vertical
    Angle
End Enum

''' <summary>
''' Pen colour and width are stored as plain values here, unlike STR_LINE and STR_MARK, which hold a
''' Pen object.
''' </summary>
Public Structure STR_FIXREPERE
    Public hidden As Boolean
    Public removed As Boolean
    Public origin As PointF
    Public angle As Double
    Public axelength As Double
    Public arrowlength As Integer
    Public centred As Boolean
    Public pencolor As Color
    Public penwidth As Integer
    Public texto As String
    Public textx As String
    Public texty As String
    ''' <summary>
    ''' Font is a reference type holding a GDI handle, and copying the structure copies only the
    ''' reference. Disposing the font through one copy makes it unusable in every copy.
    ''' </summary>
    Public font As Font
End Structure

''' <summary>
''' The line is embedded by value, so copying an arrow copies its end points but keeps the same Pen
''' object as the original.
''' </summary>
Public Structure STR_ARROW
    Public hidden As Boolean
    Public removed As Boolean
    Public line As STR_LINE
    Public startarrow As Boolean
    Public endarrow As Boolean
    Public arrowlength As Double
    Public inverted As Boolean
End Structure

Public Structure STR_BROKENLINE
    Public hidden As Boolean
    Public removed As Boolean
    Public points As PointF()
    Public pen As Pen
End Structure

Public Structure STR_Bord
    Public numPA As Integer
    Public numPB As Integer
End Structure

''' <summary>
''' As a structure field, point starts as Nothing. Code reading it must first assign or check the
''' list.
''' </summary>
Public Structure STR_Branchement
    Public num_seg As Integer
    Public num_cont As Integer
    Public dist_relBase As Double
    Public dist_relAjou As Double
    Public point As List(Of STR_Point)
    Public valid As Boolean
End Structure

''' <summary>
''' nbcotes and nbdimensions are stored apart from the arrays they describe, so nothing here keeps
''' them equal to the array lengths. Both are Short, which caps them at 32767.
''' </summary>
Public Structure STR_COTATION
    Public indicefirstnode As Integer
    Public indicefirstsegment As Integer
    Public nbcotes As Short
    Public cotes As STR_COTE()
    Public nbdimensions As Short
    Public dimensions As STR_DIMENSION()
End Structure

Public Structure STR_COTE
    Public startpoint As PointF
    Public endpoint As PointF
    Public flechestart As Boolean
    Public flecheend As Boolean
    Public flechesinversees As Boolean
    Public cotevalue As String
    Public cotesymbol As String
    Public displayedvalue As Boolean
    Public textlocation As Integer
    Public textorientation As Integer
    Public textcolor As Color
    Public flechecolor As Color
    Public textfont As Font
End Structure

Public Enum enu_DirectionCotation
    Vertical
    Horizontal
    Oblique
End Enum

Public Structure STR_DIMENSION
    Public name As String
    Public value As String
    Public unit As String
End Structure


''' <summary>
''' Has the same five fields as STR_PLOT but is a distinct type. A value of one cannot be assigned
''' to the other except field by field.
''' </summary>
Public Structure strAffichage
    Public uOri As Double
    Public vOri As Double
    Public CRed As Double
    Public XpMin As Double
    Public YpMin As Double
End Structure

''' <summary>
''' layers is Nothing until assigned. Each layer groups its primitives by kind in separate arrays,
''' and every one of the seven primitive types carries its own hidden and removed flags.
''' </summary>
Public Structure STR_DRAWING
    Public layers As STR_LAYER()
End Structure


Public Structure STR_LAYER
    Public lines As STR_LINE()
    Public brokenlines As STR_BROKENLINE()
    Public polygons As STR_POLYGON()
    Public marks As STR_MARK()
    Public fixreperes As STR_FIXREPERE()
    Public texts As STR_TEXT()
    Public arrows As STR_ARROW()
End Structure

Public Structure STR_LINE
    Public hidden As Boolean
    Public removed As Boolean
    Public startpoint As PointF
    Public endpoint As PointF
    Public pen As Pen
End Structure

Public Structure STR_Ligne
    Public point_A As STR_Point
    Public point_B As STR_Point
    Public point_M As STR_Point
    Public rayon As Double
    Public angl_cerc As Double
End Structure

Public Structure STR_MARK
    Public hidden As Boolean
    Public removed As Boolean
    Public centre As PointF
    Public shape As Integer
    Public shapesize As Integer
    Public borderpen As Pen
    Public filled As Boolean
    Public fillbrush As Brush
End Structure

Public Structure STR_PLOT
    Public uOri As Double
    Public vOri As Double
    Public CRed As Double
    Public XpMin As Double
    Public YpMin As Double
End Structure

''' <summary>
''' nbpoints is a separate count, and each property has its own array. The structure itself does not
''' tie the length of any array to nbpoints or to the other arrays.
''' </summary>
Public Structure STR_POINTSWITHTEXTS
    Public nbpoints As Integer
    Public xC As Double()
    Public yC As Double()
    Public pointdiameter As Double()
    Public pointfilled As Boolean()
    Public pointcolor As Color()
    Public text As String()
    Public textlocdx As Double()
    Public textlocdy As Double()
    Public textangle As Double()
    Public textfont As Font()
    Public textcolor As Color()
    Public texthorizalign As HorizontalAlignment()
    Public textframed As Boolean()
    Public framecolor As Color()
End Structure


Public Structure STR_POLYGON
    Public hidden As Boolean
    Public removed As Boolean
    Public points As PointF()
    Public bordered As Boolean
    Public borderpen As Pen
    Public filled As Boolean
    Public fillbrush As SolidBrush
End Structure

Public Structure STR_Point
    Public X As Double
    Public Y As Double
    Public border As Boolean
End Structure

Public Structure STR_Pointeur
    Public X As Double
    Public Y As Double
    Public angle As Double
End Structure

Public Structure STR_RECTANGLEF
    Public x1 As Double
    Public y1 As Double
    Public x2 As Double
    Public y2 As Double
End Structure

''' <summary>
''' Integer corners plus the exist flag. A rectangle can be marked absent while keeping its last
''' coordinates, and a default value has exist False.
''' </summary>
Public Structure STR_RECTANGLEZ
    Public x1 As Integer
    Public y1 As Integer
    Public x2 As Integer
    Public y2 As Integer
    Public exist As Boolean
End Structure


''' <summary>
''' ensemble_seg, cont and seg_branch start as Nothing. Assigning one STR_SSection to another copies
''' the counts and flags, but both copies then share the same lists and array, so editing segments
''' through the copy changes the original too.
''' </summary>
Public Structure STR_SSection
    Public ensemble_seg As List(Of STR_SegDr)
    Public nbr_act As Integer
    Public nbr_seg As Integer
    Public nbr_trous As Integer
    Public cont As List(Of STR_CONTOUR)
    Public section_fermee As Boolean
    Public section_fermante As Boolean
    Public seg_branch As Integer()
End Structure


''' <summary>
''' The three STR_Ligne values are embedded by value, so they are copied together with the segment.
''' Only the lists inside their STR_Point members would be shared, and STR_Point holds none.
''' </summary>
Public Structure STR_SegDr
    Public ligneMoy As STR_Ligne
    Public ligneInt As STR_Ligne
    Public ligneExt As STR_Ligne
    Public longueur As Double
    Public epaisseur As Double
    Public direction As Double
    Public nbr_seg_cercle As Integer
    Public extr As Boolean
End Structure

Public Structure STR_TEXT
    Public hidden As Boolean
    Public removed As Boolean
    Public text As String
    Public font As Font
    Public location As PointF
    Public fixoffset As PointF
    Public angle As Double
    Public HAlignment As Integer
    Public VAlignment As Integer
    Public textbrush As Brush
    Public framed As Boolean
    Public framepen As Pen
    Public filledframe As Boolean
    Public framefillColor As Color
End Structure

''' <summary>
''' leng, ang and coef are aliases with the values 0, 1 and 2. They are equal to Length, AngleDeg
''' and None.
''' </summary>
Public Enum enu_UnitTypes
    Length
    AngleDeg
    None
    leng = Length
    ang = AngleDeg
    coef = None
End Enum

Public Structure STR_AXESANDPOINTS
    Public drawyiIzi As Boolean
    Public drawyOz As Boolean
    Public drawYGZ As Boolean
    Public drawANP As Boolean
    Public drawShearCentre As Boolean
    Public drawPointsExtremes As Integer
    Public yPointExtreme As Double
    Public zPointExtreme As Double
End Structure


''' <summary>
''' nbactions is a separate count, and codeaction and the three param arrays are separate fields.
''' The structure does not tie their lengths to nbactions or to each other, and erreur and unit
''' start as Nothing.
''' </summary>
Public Structure STR_CHEMIN

    Public nbactions As Integer
    Public codeaction As String()
    Public param1 As Double()
    Public param2 As Double()
    Public param3 As Double()

    Public sectionmince As Boolean
    Public discretarc90 As Integer
    Public erreur As String
    Public unit As String

End Structure
