' Exposes one public constant, ID, a GUID string in braces.
Option Explicit On
Option Strict On
Module JSSheetModule
    Public Const ID As String = "{445C4797-07D7-4640-B7AA-6C3D5543B899}"

End Module
