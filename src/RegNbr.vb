''' <summary>
''' Registration state read at start-up.
''' </summary>
Module RegNbr
    Public LockTest As Short
End Module
