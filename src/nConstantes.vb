''' <summary>
''' Declares NumMaxMandos, a public, changeable Byte that starts at 6.
''' </summary>
Module nConstantes
    Public NumMaxMandos As Byte = 6
End Module
