' Declares one private integer field at module scope.
Imports Microsoft.Win32
Imports SectionProperties.Point
Imports System.Math

Partial Module Mod_SectionsParametrees
    ''' <summary>
    ''' Private, so only members of this module can access it.
    ''' </summary>
    Private numstartnode As Integer

End Module
