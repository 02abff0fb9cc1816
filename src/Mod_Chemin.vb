''' <summary>
''' Keeps two lookup tables per path action, a short code and a display label, and can map a label
''' back to its enum number. Initialize_Textes_CheminActions must run before either table or the
''' label search is used.
''' </summary>
Module Mod_Chemin

#Region "Type"
    ''' <summary>
    ''' Display label per action; empty until the initializer runs.
    ''' </summary>
    Public CheminAction As New Dictionary(Of Enu_CheminAction, String)
    ''' <summary>
    ''' Short code per action, filled alongside the labels.
    ''' </summary>
    Public CheminActionCode As New Dictionary(Of Enu_CheminAction, String)
#End Region

#Region "Initialize Textes"
    ''' <summary>
    ''' Assigning by key overwrites, so a repeat call still leaves ten entries in each table.
    ''' </summary>
    Public Sub Initialize_Textes_CheminActions()
        CheminActionCode(Enu_CheminAction.Point_départ) = "PTDEP"
        CheminActionCode(Enu_CheminAction.Segment_droit) = "SEGDR"
        CheminActionCode(Enu_CheminAction.Segment_droit_relatif) = "SEGDRREL"
        CheminActionCode(Enu_CheminAction.Segment_droit_vers_point) = "SEGDRVPT"
        CheminActionCode(Enu_CheminAction.Arc_de_cercle) = "ARCL"
        CheminActionCode(Enu_CheminAction.Rotation) = "ROTAT"
        CheminActionCode(Enu_CheminAction.Branchement_départ) = "BRDEP"
        CheminActionCode(Enu_CheminAction.Branchement_arrivée) = "BRARV"
        CheminActionCode(Enu_CheminAction.Fermer_chemin) = "FRMCHM"
        CheminActionCode(Enu_CheminAction.Fin_chemin) = "FINCHM"

        CheminAction(Enu_CheminAction.Point_départ) = "Point Départ"
        CheminAction(Enu_CheminAction.Segment_droit) = "Segment droit"
        CheminAction(Enu_CheminAction.Segment_droit_relatif) = "Segment droit relatif"
        CheminAction(Enu_CheminAction.Segment_droit_vers_point) = "Segment droit vers Point"
        CheminAction(Enu_CheminAction.Arc_de_cercle) = "Arc de cercle"
        CheminAction(Enu_CheminAction.Rotation) = "Rotation"
        CheminAction(Enu_CheminAction.Branchement_départ) = "Branchement Départ"
        CheminAction(Enu_CheminAction.Branchement_arrivée) = "Branchement Arrivée"
        CheminAction(Enu_CheminAction.Fermer_chemin) = "Fermer Chemin"
        CheminAction(Enu_CheminAction.Fin_chemin) = "Fin Chemin"

    End Sub
    
    ''' <summary>
    ''' Returns the enum number whose label matches the text exactly and case-sensitively, or -1
    ''' when none matches or the table is still empty.
    ''' </summary>
    Public Function IndiceEnu_CheminAction(ByVal chaine As String) As Integer

        For i As Integer = 0 To CheminAction.Count - 1
            ' Casting i assumes the enum values run from 0 to Count-1; with ten entries it probes
            ' 0 through 9.
            If CheminAction(CType(i, Enu_CheminAction)) = chaine Then
                Return i
            End If

        Next
        Return -1
    End Function

#End Region


End Module
