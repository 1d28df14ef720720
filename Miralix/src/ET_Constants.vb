''' <summary>
''' Values of bDropBoxStop and of the delete counter: -1 keeps the sync going, 2 stops it, 0 is a cleared count.
''' </summary>
Public Enum ET_Constants
    CONTINUECMD = -1
    INTNORMAL = 0
    STOPCONTINUECMD = 2
End Enum
