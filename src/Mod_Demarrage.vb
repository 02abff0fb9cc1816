' Runs the section-property tool either as a window or, when given a keyword and a file name, as a
' batch job that writes a text report. In batch mode a contour comes either straight from a .cont
' file (nodes and segments) or from a .chem path description that funcChemin reads and
' funcCreationContour turns into a contour. calculProp then hands a transformed copy of the
' contour to SectionProperties.Exec, which fills the module-level section and mesh.
' createFicherResultat then writes the results as the contour name plus ".res". Failures are shown
' in a message box and signalled by setting the contour name to "Error" (or the path's erreur to
' 1), which the callers check before going on.
Imports SectionProperties
Imports Microsoft.VisualBasic.FileIO
Imports System.Globalization
Imports System.Math
Imports Microsoft.Office.Interop

Module Mod_Demarrage
    ''' <summary>
    ''' Contour most recently built by funcCreationContour; each retry there overwrites it, and its
    ''' final value is what that function returns.
    ''' </summary>
    Dim chemin_contour As STR_CONTOUR
    Dim x(), y() As Single
    Dim segor(), segex() As Short

    Public contour As STR_CONTOUR
    Public mesh As STR_MESH
    ''' <summary>
    ''' calculProp replaces section and mesh with new instances and lets SectionProperties.Exec fill
    ''' them, so after a call they hold that calculation's results.
    ''' </summary>
    Public section As STR_SECTION
    Public mesh_save As STR_MESH
    ''' <summary>
    ''' Origin (yU, zU) and angle alphaU of the frame the contour is moved into before the
    ''' calculation; calculProp sets all three to zero, which makes that move leave every point
    ''' where it is.
    ''' </summary>
    Public yU, zU, alphaU As Double

    ''' <summary>
    ''' With arguments, the first one is the keyword and the second a file name; without arguments
    ''' the main form is shown instead.
    ''' </summary>
    Sub Main()
        If My.Application.CommandLineArgs.Count > 0 Then
            ' La DLL est appelée avec arguments
            Dim myContour As STR_CONTOUR = New STR_CONTOUR()
            Dim myProp As STR_SECTION = New STR_SECTION()
            Dim curDir As String
            Dim chem As String
            Dim myChem As STR_CHEMIN
            Dim notice As String
            Dim propName As String
            ' The keyword is matched without regard to case and may start with "/" or "\".
            Select Case My.Application.CommandLineArgs(0).ToUpper
                Case "\PROP", "/PROP"
                    Dim propList As List(Of String)
                    ' GetFullPath makes the list path absolute, so the names that lectureProp
                    ' prefixes with its folder stay valid after the ChDir below.
                    propName = IO.Path.GetFullPath(My.Application.CommandLineArgs(1).Trim)
                    propList = New List(Of String)
                    propList = lectureProp(propName)
                    ' An empty list means the list file could not be read, or it had no names
                    ' before its first blank line.
                    If propList.Count = 0 Then Exit Sub
                    For i As Integer = 0 To propList.Count - 1
                        ' The text after the last dot picks the reader: "D:\w\a.cont" gives
                        ' "cont". A name with no dot keeps the whole path as its last part and is
                        ' refused below.
                        Dim strLine() As String = Split(propList(i), ".")
                        If strLine(strLine.Length - 1).ToUpper = "CONT" Then
                            myContour = lectureContour(propList(i))
                            ' Any entry that fails stops the whole list; entries already processed
                            ' keep the .res files already written.
                            If myContour.name = "Error" Then Exit Sub
                        ElseIf strLine(strLine.Length - 1).ToUpper = "CHEM" Then
                            myChem = funcChemin(propList(i))
                            If myChem.erreur = 1 Then
                                myContour.name = "Error"
                            Else
                                myContour = funcCreationContour(myChem)
                                ' The .chem path becomes the contour name, so its report is
                                ' written as that path plus ".res".
                                myContour.name = propList(i)
                                myContour.unit = myChem.unit
                            End If
                            ' funcCreationContour itself returns the name "Error" when the path
                            ' cannot be built, so this check covers both failures.
                            If myContour.name = "Error" Then Exit Sub
                        Else
                            MsgBox(propList(i) & " is neither a "".chem"" nor a "".cont"" file!" & vbLf & "Execution is interrupted!")
                            Exit Sub
                        End If
                        ' Windows lance depuis un autre rep => Définit le répertoire de travail actif
                        notice = System.Environment.GetCommandLineArgs(0)
                        ' This keeps everything before the last folder separator, so
                        ' "C:\App\Prop.exe" gives "C:\App" ("/" under Mono on Linux).
                        curDir = notice.Substring(0, notice.LastIndexOf(IO.Path.DirectorySeparatorChar))
                        ChDir(curDir)
                        ' calculProp takes the contour ByRef and sets its name to "Error" when the
                        ' calculation fails, which is why the name is checked again after the
                        ' call.
                        myProp = calculProp(myContour)
                        If myContour.name = "Error" Then Exit Sub
                        createFicherResultat(myProp, myContour.name, myContour.unit)
                    Next
                Case "\CONT", "/CONT"
                    propName = My.Application.CommandLineArgs(1).Trim
                    myContour = lectureContour(propName)
                Case "\CHEM", "/CHEM"
                    chem = My.Application.CommandLineArgs(1).Trim
                    myChem = funcChemin(chem)
                    If myChem.erreur = 1 Then
                        myContour.name = "Error"
                    Else
                        myContour = funcCreationContour(myChem)
                        myContour.name = chem
                        myContour.unit = myChem.unit
                    End If
                Case Else
                    MsgBox("Mot clé n'est pas reconnu")
                    Exit Sub
            End Select
            ' Every keyword that did not exit reaches this tail; for /PROP, myContour still holds
            ' the last list entry at this point.
            notice = System.Environment.GetCommandLineArgs(0)
            curDir = notice.Substring(0, notice.LastIndexOf(IO.Path.DirectorySeparatorChar))
            ' From here relative paths resolve against the program's folder. For /CONT or /CHEM
            ' with a relative name, the input was already read from the caller's folder, while the
            ' .res file is written under the program's folder.
            ChDir(curDir)
            If myContour.name = "Error" Then Exit Sub
            myProp = calculProp(myContour)
            If myContour.name = "Error" Then Exit Sub
            createFicherResultat(myProp, myContour.name, myContour.unit)
        Else
            ' La DLL est lancée sans arguments
            Application.EnableVisualStyles()
            Application.DoEvents()
            ' Frm_Main runs as the application's form, and Main returns when it closes.
            Application.Run(Frm_Main)
        End If

    End Sub
    ''' <summary>
    ''' Reads a list file of contour file names, one per line, and returns each with the list file's
    ''' folder in front; an empty list signals failure.
    ''' </summary>
    Private Function lectureProp(ByVal fileName As String) As List(Of String)
        Dim propList As New List(Of String)
        ' Chr(92) is the backslash ("/" too under Mono on Linux). Each listed name is prefixed
        ' with the list file's folder.
        ' For example, "D:\w\list.prop" with the line "a.cont" gives "D:\w\a.cont".
        Dim str() As String = fileName.Split(Chr(92), IO.Path.DirectorySeparatorChar)
        Dim curDir As String = fileName.Replace(str(str.GetUpperBound(0)), "")
        Dim lecFic As IO.StreamReader = Nothing
        Dim strLine As String = Nothing
        Try
            lecFic = New IO.StreamReader(fileName)
            Do
                strLine = lecFic.ReadLine()
                ' In VB a string compared with Nothing also equals it when empty, so reading stops
                ' at the end of the file or at the first blank line.
                If strLine = Nothing Then
                    Exit Do
                Else
                    strLine = curDir & strLine
                    propList.Add(strLine)
                End If
            Loop
        Catch errio As Exception
            ' The names read before the failure are discarded, so the caller gets an empty
            ' list.
            MsgBox("Problem in reading " & strLine & "!" & vbLf & "Execution is interrupted!")
            propList.Clear()
        Finally
            If lecFic IsNot Nothing Then lecFic.Close()
        End Try
        Return propList
    End Function

    ''' <summary>
    ''' Reads a .cont file: an optional unit line, a node count, one line per node, a segment count
    ''' and one line per segment. Nodes and segments are stored from index 1. Index 0 exists only
    ''' because ReDim takes an upper bound, and it is marked as on the border.
    ''' </summary>
    Private Function lectureContour(ByVal fileName As String) As STR_CONTOUR
        Dim contour As New STR_CONTOUR
        Dim strLine As String = Nothing
        Dim strTable() As String
        Dim i As Int32
        Dim nbnodes, nbsegments As Int32
        Dim sepDef As String
        Dim lecFic As IO.StreamReader = Nothing
        Try
            lecFic = New IO.StreamReader(fileName)
            strLine = lecFic.ReadLine
            ' If the first line is not a unit, cm is assumed and that same line is parsed as the
            ' node count below.
            If strLine = "cm" Or strLine = "mm" Then
                contour.unit = strLine
                strLine = lecFic.ReadLine
            Else
                contour.unit = "cm"
            End If
            ' Lecture nbnodes--------------------------------------------------------------------
            strTable = Split(strLine, " ")
            Try
                nbnodes = Integer.Parse(strTable(0))
            Catch ex As Exception
                MsgBox("File " & fileName & " has a wrong format!")
                contour.name = "Error"
                ' The outer Finally still runs on this early Return, so the file is closed.
                Return contour
            End Try
            ' ReDim takes the upper bound, so nbnodes = 4 gives five slots, 0 to 4.
            ReDim contour.nodes.onborder(nbnodes), contour.nodes.x(nbnodes), contour.nodes.y(nbnodes)
            contour.nodes.nbnodes = nbnodes
            ' Lecture onborder, x, y--------------------------------------------------------------
            i = 0
            contour.nodes.onborder(i) = True
            sepDef = CultureInfo.InstalledUICulture.NumberFormat.NumberDecimalSeparator
            For i = 1 To nbnodes
                contour.nodes.onborder(i) = True
                strLine = lecFic.ReadLine
                ' Field 0 of a node line is not read; field 1 is x and field 2 is y.
                strTable = Split(strLine, " ")
                Try
                    contour.nodes.x(i) = Double.Parse(strTable(1))
                    contour.nodes.y(i) = Double.Parse(strTable(2))
                Catch ex As Exception
                    If sepDef = "." Then
                        contour.nodes.x(i) = Double.Parse(strTable(1).Replace(",", sepDef))
                        contour.nodes.y(i) = Double.Parse(strTable(2).Replace(",", sepDef))
                    Else
                        contour.nodes.x(i) = Double.Parse(strTable(1).Replace(".", sepDef))
                        contour.nodes.y(i) = Double.Parse(strTable(2).Replace(".", sepDef))
                    End If
                End Try
            Next
            ' Lecture nbsegments--------------------------------------------------------------------
            strLine = lecFic.ReadLine
            strTable = Split(strLine, " ")
            Try
                nbsegments = Integer.Parse(strTable(0))
            Catch ex As Exception
                MsgBox("File " & fileName & " has a wrong format!")
                contour.name = "Error"
                Return contour
            End Try
            ReDim contour.segments.onborder(nbsegments), contour.segments.endnode(nbsegments), contour.segments.startnode(nbsegments)
            contour.segments.nbsegments = nbsegments
            ' Lecture onborder, start node, end node-----------------------------------------------
            contour.segments.onborder(0) = True
            For i = 1 To nbsegments
                contour.segments.onborder(i) = True
                strLine = lecFic.ReadLine
                strTable = Split(strLine, " ")
                ' Start and end node numbers are fields 1 and 2. They are parsed as Double and
                ' stored in the node-number arrays, which calculProp copies as Int32.
                contour.segments.startnode(i) = Double.Parse(strTable(1))
                contour.segments.endnode(i) = Double.Parse(strTable(2))
            Next
            ' The file path becomes the contour name only once everything has been read; Main uses
            ' it as the base of the .res file name.
            contour.name = fileName
        Catch ex As Exception
            MsgBox("Error in reading " & fileName)
            contour.name = "Error"
        Finally
            If lecFic IsNot Nothing Then lecFic.Close()
        End Try
        Return contour
    End Function
    ''' <summary>
    ''' Reads a .chem path description into STR_CHEMIN; erreur = 1 marks a format or reading
    ''' failure, and the caller checks it before building a contour.
    ''' </summary>
    Private Function funcChemin(ByVal fileName As String) As STR_CHEMIN
        Dim chemin As New STR_CHEMIN
        Dim strLine As String = Nothing
        Dim lecFic As IO.StreamReader = Nothing
        Try
            lecFic = New IO.StreamReader(fileName)
            ' Lecture sectionmince-----------------------------------------------------------------
            strLine = lecFic.ReadLine
            ' The first line must be TRUE or FALSE, in any case; anything else is a format error.
            If strLine.ToUpper = "TRUE" Then
                chemin.sectionmince = True
            ElseIf strLine.ToUpper = "FALSE" Then
                chemin.sectionmince = False
            Else
                MsgBox("File " & fileName & " has a wrong format!")
                chemin.erreur = 1
                Return chemin
            End If

            ' Lecture unit-------------------------------------------------------------------------
            strLine = lecFic.ReadLine
            ' Whether or not a unit line is present, one line is dropped before the action count:
            ' with a unit it is the line after it, without one it is the line just tested. So the
            ' count is on the fourth line with a unit and on the third without.
            If strLine = "mm" OrElse strLine = "cm" Then
                chemin.unit = strLine
                strLine = lecFic.ReadLine
            Else
                chemin.unit = "cm"
            End If

            ' Lecture nbactions--------------------------------------------------------------------
            strLine = lecFic.ReadLine
            ' The count line is converted to a number implicitly; text that is not a number throws
            ' and lands in the outer Catch.
            chemin.nbactions = strLine

            strLine = lecFic.ReadLine

            ' Each array gets nbactions + 1 slots; actions use indexes 1 to nbactions.
            ReDim chemin.param1(chemin.nbactions)
            ReDim chemin.param2(chemin.nbactions)
            ReDim chemin.param3(chemin.nbactions)
            ReDim chemin.codeaction(chemin.nbactions)

            Dim sepDef As String = CultureInfo.InstalledUICulture.NumberFormat.NumberDecimalSeparator
            ' Each action takes exactly twelve lines: three skipped, param1, two skipped, param2,
            ' two skipped, param3, one skipped, then the action code. One missing line shifts
            ' every action after it.
            For i = 1 To chemin.nbactions
                ' Lecture infos de l'action--------------------------------------------------------
                strLine = lecFic.ReadLine
                strLine = lecFic.ReadLine
                strLine = lecFic.ReadLine
                strLine = lecFic.ReadLine
                ' An empty parameter line leaves that parameter at its default of zero; the
                ' decimal-mark retry works as in lectureContour.
                If Not strLine = "" Then
                    Try
                        chemin.param1(i) = Double.Parse(strLine)
                    Catch ex As Exception
                        If sepDef = "." Then
                            chemin.param1(i) = Double.Parse(strLine.Replace(",", sepDef))
                        Else
                            chemin.param1(i) = Double.Parse(strLine.Replace(".", sepDef))
                        End If
                    End Try

                End If
                strLine = lecFic.ReadLine
                strLine = lecFic.ReadLine
                strLine = lecFic.ReadLine
                If Not strLine = "" Then
                    Try
                        chemin.param2(i) = Double.Parse(strLine)
                    Catch ex As Exception
                        If sepDef = "." Then
                            chemin.param2(i) = Double.Parse(strLine.Replace(",", sepDef))
                        Else
                            chemin.param2(i) = Double.Parse(strLine.Replace(".", sepDef))
                        End If
                    End Try
                End If
                strLine = lecFic.ReadLine
                strLine = lecFic.ReadLine
                strLine = lecFic.ReadLine
                If Not strLine = "" Then
                    Try
                        chemin.param3(i) = Double.Parse(strLine)
                    Catch ex As Exception
                        If sepDef = "." Then
                            chemin.param3(i) = Double.Parse(strLine.Replace(",", sepDef))
                        Else
                            chemin.param3(i) = Double.Parse(strLine.Replace(".", sepDef))
                        End If
                    End Try
                End If
                strLine = lecFic.ReadLine
                strLine = lecFic.ReadLine
                chemin.codeaction(i) = strLine
            Next
            lecFic.Close()
        Catch ex As Exception
            MsgBox("Error in reading " & fileName)
            chemin.erreur = 1
        Finally
            If lecFic IsNot Nothing Then lecFic.Close()
        End Try

        Return chemin
    End Function

    ''' <summary>
    ''' Builds a contour from a path through Contour.TraitementChemin. When that reports an error,
    ''' it retries with one action fewer each time to find the action that breaks it.
    ''' </summary>
    Public Function funcCreationContour(ByVal chemin As STR_CHEMIN) As STR_CONTOUR
        Dim myTrait As Contour.TraitementChemin = New Contour.TraitementChemin()
        myTrait.Chemin = chemin
        chemin_contour = New STR_CONTOUR
        chemin_contour = myTrait.creerContour
        ' A non-empty erreur on the processor's Chemin after creerContour means the contour could
        ' not be built.
        If Not myTrait.Chemin.erreur = "" Then
            Dim cheminbis As STR_CHEMIN
            Dim strErreur, strErreurDef As String
            Dim i As Int32
            cheminbis = chemin
            strErreurDef = myTrait.Chemin.erreur
            i = 0
            ' Each pass drops the last action. The loop stops at the first count that builds, or
            ' when fewer than two actions remain.
            Do
                strErreur = ""
                cheminbis.nbactions = cheminbis.nbactions - 1
                cheminbis.erreur = ""
                myTrait.Chemin = cheminbis
                chemin_contour = New STR_CONTOUR
                chemin_contour = myTrait.creerContour
                i += 1
            Loop Until myTrait.Chemin.erreur = "" Or cheminbis.nbactions < 2
            ' i counts the shortened attempts. For example, with 5 actions: 5 fails, 4 fails, 3
            ' builds, so i ends at 2 and index = 5 - (2 - 1) = 4, the first action whose addition
            ' makes building fail.
            Dim index As Int32 = chemin.nbactions - (i - 1)
            MsgBox("Création du Contour impossible - Corrigez sa description." &
        vbLf & vbLf & "( L'action n° " & index & " n'est pas valide)")
            ' A contour built from a shortened path is not accepted: its name is set to "Error" so
            ' the callers stop.
            chemin_contour.name = "Error"
        End If
        Return chemin_contour

    End Function
    ''' <summary>
    ''' Computes the properties of a contour through SectionProperties.Exec and returns the filled
    ''' section. On failure it shows Exec's message, sets contour.name (ByRef) to "Error" and
    ''' assigns no return value.
    ''' </summary>
    Private Function calculProp(ByRef contour As STR_CONTOUR) As STR_SECTION
        section = New STR_SECTION
        mesh = New STR_MESH

        Dim ret As Int16
        Dim pv As SectionProperties.SectionProperties
        Dim scratchpad As String = ""

        ' Initialise les vecteurs pour l'appel de la DLL
        yU = 0
        zU = 0
        alphaU = 0

        Dim y0 As Double = -Sin(alphaU) * yU - Cos(alphaU) * zU
        Dim z0 As Double = Cos(alphaU) * yU - Sin(alphaU) * zU

        Dim alpha As Double = -alphaU
        Dim npoin As Int32 = (contour.nodes.nbnodes)

        Dim contourberts() As Double

        ' Translation et rotation du contour
        Dim Contourtrans = New STR_CONTOUR()

        ' The contour is rebuilt from cloned arrays, so the transform below changes only this copy
        ' and the caller's node coordinates stay as read.
        Contourtrans.name = contour.name
        Contourtrans.nbtrianglesuser = contour.nbtrianglesuser
        Contourtrans.nodes.x = CType(contour.nodes.x.Clone, Double())
        Contourtrans.nodes.y = CType(contour.nodes.y.Clone, Double())
        Contourtrans.nodes.nbnodes = contour.nodes.nbnodes
        Contourtrans.nodes.onborder = CType(contour.nodes.onborder.Clone, Boolean())
        Contourtrans.segments.endnode = CType(contour.segments.endnode.Clone, Int32())
        Contourtrans.segments.startnode = CType(contour.segments.startnode.Clone, Int32())
        Contourtrans.segments.nbsegments = contour.segments.nbsegments
        Contourtrans.segments.onborder = CType(contour.segments.onborder.Clone, Boolean())

        Dim valy As Double
        Dim valz As Double
        For ipoin = 1 To npoin
            valy = Contourtrans.nodes.x(ipoin)
            valz = Contourtrans.nodes.y(ipoin)
            ' Coordinates in the frame with origin (yU, zU) turned by alphaU: with alphaU = 0 and
            ' origin 0, the point (3, 2) stays (3, 2). Node 0 is not moved, as the loop starts at
            ' 1.
            Contourtrans.nodes.x(ipoin) = (valy - yU) * Cos(alphaU) + (valz - zU) * Sin(alphaU)
            Contourtrans.nodes.y(ipoin) = -(valy - yU) * Sin(alphaU) + (valz - zU) * Cos(alphaU)
        Next
        pv = New SectionProperties.SectionProperties

        ' Exec fills the module-level section and mesh and puts any error text in scratchpad; a
        ' nonzero return code means failure.
        ret = pv.Exec(True, True, Contourtrans, section, mesh, scratchpad, 0, contourberts)
        pv = Nothing

        If ret <> 0 Then
            MsgBox(scratchpad, , "Erreur dans le calcul des propriétés (DLL)")
            contour.name = "Error"
        Else
            calculProp = section
        End If
    End Function
    ''' <summary>
    ''' Writes the report for one contour to filename &amp; ".res", replacing any file of that name,
    ''' with one labelled value per line in a fixed order.
    ''' </summary>
    Private Sub createFicherResultat(ByVal section As STR_SECTION, ByVal filename As String, ByVal unit As String)
        ' The labels below state cm units; for a contour in mm, the section is first passed
        ' through Frm_Main.convertProperties with factor 0.1.
        If unit = "mm" Then
            section = Frm_Main.convertProperties(section, 0.1)
        End If
        ' FreeFile gives a file number not yet in use, which FileOpen, PrintLine and FileClose
        ' then share.
        Dim intFileNbr As Integer = FreeFile()
        FileOpen(intFileNbr, filename & ".res", OpenMode.Output)
        PrintLine(intFileNbr, "---------------------------")
        PrintLine(intFileNbr, "--------PropSection--------")
        PrintLine(intFileNbr, "---------------------------")
        PrintLine(intFileNbr, "-------version " & Variables.APPVERSION & "-------")
        PrintLine(intFileNbr, "---------------------------")
        PrintLine(intFileNbr, "")
        PrintLine(intFileNbr, "")
        PrintLine(intFileNbr, "---------------------------")
        PrintLine(intFileNbr, "Propriétés de la section")
        PrintLine(intFileNbr, "---------------------------")
        ' Values are appended with &, so they are written in the current culture's number format.
        PrintLine(intFileNbr, "Aire totale de section				[A] [cm^2] =		" & section.Aire)
        PrintLine(intFileNbr, "")
        ' The values in this block carry the suffix u and refer to the user frame yOz.
        PrintLine(intFileNbr, "Dans le repère Utilisateur yOz")
        PrintLine(intFileNbr, "------------------------------")
        PrintLine(intFileNbr, "Moment statique /Oy				[Sy] [cm^3] =		" & section.Syu)
        PrintLine(intFileNbr, "Moment statique /Oz				[Sz] [cm^3] =		" & section.Szu)
        PrintLine(intFileNbr, "Moment quadratique /Oy				[Iy] [cm^4] =		" & section.Iyu)
        PrintLine(intFileNbr, "Moment quadratique /Oz				[Iz] [cm^4] =		" & section.Izu)
        PrintLine(intFileNbr, "Moment produit /O				[Iyz] [cm^4] =		" & section.IyzOu)
        PrintLine(intFileNbr, "Abscisse du cdg G dans yOz			[yG] [cm] =		" & section.yGu)
        PrintLine(intFileNbr, "Ordonné du cdg G dans yOz			[zG] [cm] =		" & section.zGu)
        PrintLine(intFileNbr, "Angle de GY/Oy (+ : trigo) (GY : axe fort)	[theta] [rad] =		" & section.tetau)
        PrintLine(intFileNbr, "Moment quadratique /Gy (//Oy)			[IyG] [cm^4] =		" & section.IyGu)
        PrintLine(intFileNbr, "Moment quadratique /Gz (//Oz)			[IzG] [cm^4] =		" & section.IzGu)
        PrintLine(intFileNbr, "Moment produit /G				[IyzG] [cm^4] =		" & section.IyzGu)
        PrintLine(intFileNbr, "Module élastique fibre supérieure (z+) /Oy	[Welysup] [cm^3] =	" & section.Welysupu)
        PrintLine(intFileNbr, "Module élastique fibre inférieure (z-) /Oy	[Welyinf] [cm^3] =	" & section.Welyinfu)
        PrintLine(intFileNbr, "Module élastique fibre supérieure (y+) /Oz	[Welzsup] [cm^3] =	" & section.Welzsupu)
        PrintLine(intFileNbr, "Module élastique fibre inférieure (y-) /Oz	[Welzinf] [cm^3] =	" & section.Welzinfu)
        PrintLine(intFileNbr, "Noeud extrême donnant Welysup			[nvzsup] =		" & section.nvzsupu)
        PrintLine(intFileNbr, "Noeud extrême donnant Welyinf			[nvzinf] =		" & section.nvzinfu)
        PrintLine(intFileNbr, "Noeud extrême donnant Welzsup			[nvysup] =		" & section.nvysupu)
        PrintLine(intFileNbr, "Noeud extrême donnant Welzinf			[nvyinf] =		" & section.nvyinfu)
        PrintLine(intFileNbr, "Ordonné z du noeud nvzsup			[vzsup] [cm] =		" & section.vzsupu)
        PrintLine(intFileNbr, "Ordonné z du noeud nvzinf			[vzinf] [cm] =		" & section.vzinfu)
        PrintLine(intFileNbr, "Ordonné y du noeud nvysup			[vysup] [cm] =		" & section.vysupu)
        PrintLine(intFileNbr, "Ordonné y du noeud nvyinf			[vyinf] [cm] =		" & section.vyinfu)
        PrintLine(intFileNbr, "")
        ' The values in this block carry the suffix p and refer to the principal frame YGZ.
        PrintLine(intFileNbr, "Dans le repère Principal YGZ")
        PrintLine(intFileNbr, "----------------------------")
        PrintLine(intFileNbr, "Moment quadratique principal/GY (axe fort)	[IY] [cm^4] =		" & section.Iyp)
        PrintLine(intFileNbr, "Moment quadratique principal/GY (axe faible)	[IZ] [cm^4] =		" & section.Izp)
        PrintLine(intFileNbr, "Inertie polaire principale /G			[IpG] [cm^4] =		" & section.Iyzp)
        PrintLine(intFileNbr, "Rayon de giration /GY (axe fort)		[rY] [cm] =		" & section.ryp)
        PrintLine(intFileNbr, "Rayon de giration /GZ (axe faible)		[rZ] [cm] =		" & section.rzp)
        PrintLine(intFileNbr, "Rayon de giration polaire /G			[rYZ] [cm] =		" & section.ryzp)
        PrintLine(intFileNbr, "Constante de stabilité /GY			[bstabY] [cm^5] =	" & section.betastabyp)
        PrintLine(intFileNbr, "Constante de stabilité /GZ			[bstabZ] [cm^5] =	" & section.betastabzp)
        PrintLine(intFileNbr, "Module élastique fibre supérieure (Z+) /GY	[WelYsup] [cm^3] =	" & section.Welysupp)
        PrintLine(intFileNbr, "Module élastique fibre inférieure (Z-) /GY	[WelYinf] [cm^3] =	" & section.Welyinfp)
        PrintLine(intFileNbr, "Module élastique fibre supérieure (Y+) /GZ	[WelZsup] [cm^3] =	" & section.Welzsupp)
        PrintLine(intFileNbr, "Module élastique fibre inférieure (Y-) /GZ	[WelZinf] [cm^3] =	" & section.Welzinfp)
        PrintLine(intFileNbr, "Noeud extrême donnant WelYsup			[nvZsup] =		" & section.nvzsupp)
        PrintLine(intFileNbr, "Noeud extrême donnant WelYinf			[nvZinf] =		" & section.nvzinfp)
        PrintLine(intFileNbr, "Noeud extrême donnant WelZsup			[nvYsup] =		" & section.nvysupp)
        PrintLine(intFileNbr, "Noeud extrême donnant WelZinf			[nvYinf] =		" & section.nvyinfp)
        PrintLine(intFileNbr, "Ordonné Z du noeud nvZsup			[vZsup] [cm] =		" & section.vzsupp)
        PrintLine(intFileNbr, "Ordonné Z du noeud nvZinf			[vZinf] [cm] =		" & section.vzinfp)
        PrintLine(intFileNbr, "Ordonné Y du noeud nvYsup			[vYsup] [cm] =		" & section.vysupp)
        PrintLine(intFileNbr, "Ordonné Y du noeud nvYinf			[vYinf] [cm] =		" & section.vyinfp)
        PrintLine(intFileNbr, "Module plastique /GY				[WplY] [cm^3] =		" & section.Wplyp)
        PrintLine(intFileNbr, "Ordonné de l'axe plastique dans YGZ		[ZplY] [cm] =		" & section.zplyp)
        PrintLine(intFileNbr, "Module plastique /GZ				[WplZ] [cm^3] =		" & section.Wplzp)
        PrintLine(intFileNbr, "Abscisse de l'axe plastique dans YGZ		[YplZ] [cm] =		" & section.yplzp)
        PrintLine(intFileNbr, "")
        ' Torsion values: shear centre in both frames, torsion and warping constants, and the
        ' sectorial area extremes with their triangle numbers.
        PrintLine(intFileNbr, "Propriétés liées à la torsion")
        PrintLine(intFileNbr, "-----------------------------")
        PrintLine(intFileNbr, "Abscisse centre de cisaillement S dans yOz	[yS] [cm] =		" & section.yCu)
        PrintLine(intFileNbr, "Ordonné centre de cisaillement S dans yOz	[zS] [cm] =		" & section.zCu)
        PrintLine(intFileNbr, "Abscisse centre de cisaillement S dans YGZ	[YS] [cm] =		" & section.yCp)
        PrintLine(intFileNbr, "Ordonné centre de cisaillement S dans YGZ	[ZS] [cm] =		" & section.zCp)
        PrintLine(intFileNbr, "Inertie de torsion				[It][cm^4] =		" & section.It)
        PrintLine(intFileNbr, "Inertie de gauchissement			[Iw] [cm^6] =		" & section.Iw)
        PrintLine(intFileNbr, "Ordonnée maximale de l'aire sectorielle		[wmax] [cm^2] =		" & section.wmax)
        PrintLine(intFileNbr, "Ordonnée minimale de l'aire sectorielle		[wmin] [cm^2] =		" & section.wmin)
        PrintLine(intFileNbr, "Triangle donnant wmax				[nwmax] =		" & section.nwmax)
        PrintLine(intFileNbr, "Triangle donnant wmin				[nwmin] =		" & section.nwmin)
        PrintLine(intFileNbr, "Inertie de rotation				[IrS] [cm^4] =		" & section.IrC)
        PrintLine(intFileNbr, "Facteur de Wagner d'asymétrie /GZ		[bY] [cm] =		" & section.betaYp)
        PrintLine(intFileNbr, "Facteur de Wagner d'asymétrie /GY		[bZ] [cm] =		" & section.betaZp)
        ' Nothing in this method catches a writing error, so one goes up to Main unhandled.
        FileClose(intFileNbr)
    End Sub


End Module
