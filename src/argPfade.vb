''' <summary>
''' Bundles three untyped values, pfad, uvz and filter, which the constructor sets together.
''' </summary>
Public Class argPfade
    Public pfad
    Public uvz
    Public filter
    Public Sub New(ByVal pfadI, ByVal uvzI, ByVal filterI)
        pfad = pfadI
        uvz = uvzI
        filter = filterI
    End Sub
End Class
