' Holds a figure count and one reserved four-byte integer.
Option Strict Off

Structure OBJ_Multi
    Dim figureCnt As Integer
    Dim reserved As Integer
End Structure
