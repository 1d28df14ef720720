' Wraps a single PNFOBJ_Pos holding the scroll centre.
Option Strict Off

Structure OBJ_Scroll
    Dim centerPos As PNFOBJ_Pos
End Structure
