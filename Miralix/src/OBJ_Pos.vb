' Two 32-bit integer coordinates, x followed by y.
Option Strict Off

Structure OBJ_Pos
    Dim x As Integer
    Dim y As Integer
End Structure
