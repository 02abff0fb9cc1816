''' <summary>
''' Holds the application-wide settings the modules share: the title and version (the last dotted
''' field of the product version is dropped), zoom limits, arc segment limits and the LEVEL factor
''' used by AddArcR, the decimal separator taken from formatting 1.1, length units with their scale
''' factors, and the dimension font size and spacing ratio.
''' </summary>
Module Variables

    Public Dossiers As STR_DOSSIERS

    Public APPVERSION As String = Mid(Application.ProductVersion, 1, InStrRev(Application.ProductVersion, ".") - 1)
    Public APPTITLE As String = Application.ProductName & " v" & APPVERSION

    'Parametres pour le dessin (zooms)
    Public ZOOMWHEELMAX As Single = 10.0!
    Public ZOOMWHEELMIN As Single = 0.1!
    Public STARTINDEXSECTION As Short = 5
    Public MODEEXPERT As Boolean = False

    Public LEVEL As Integer = 2
    Public Const PI As Double = 3.1415926535897931
    Public Const NBSEGARC90MAX As Integer = 50
    Public Const NBSEGARC90MIN As Integer = 6

    Public SEPARATOR_DECIMAL As String = Mid(Format(1.1, "0.0"), 2, 1)

    Public tabLengthUnits() As String = {"mm", "cm"}
    Public kLengthUnits() As Double = {1, 0.1}

    Public COTATIONFONTSIZE As Integer = 8
    Public COTATIONRAPSPACE As Integer = 15

End Module
