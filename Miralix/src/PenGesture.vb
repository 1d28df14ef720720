Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Media.Animation


Partial Public Class PenGesture
    Private frmMDI As MDIParent1forWPF
    Private frmGr As frmGround
    Public Delegate Sub GestureDelegate(bMode As Boolean)
    Public m_bGestureExe As Boolean = False
    ''' <summary>
    ''' The constructor runs the gesture action straight away, so creating an instance both stores
    ''' the two window references and performs the action for GestureNum.
    ''' </summary>
    Public Sub New(mdi As MDIParent1forWPF, hWnd As frmGround, GestureNum As Integer)
        frmMDI = mdi
        frmGr = hWnd
        Call PenGestureAction(GestureNum)
    End Sub

    ''' <summary>
    ''' Picks a per-gesture fallback (104 gives 15, 106 gives 14, 113 gives 2, any other number 0)
    ''' and passes it to GetRegistryValue with the gesture number as the value name; returns -1 when
    ''' GetRegistryKey fails.
    ''' </summary>
    Public Function GetRegValue(GestureNum As Integer) As Integer

        Dim RetVal As Integer = 0
        Dim _regKeyApp As RegistryKey = Nothing

        If GetRegistryKey(_regKeyApp, True) Then

            Select Case GestureNum
                Case 104
                    RetVal = 15
                Case 106
                    RetVal = 14
                Case 113
                    RetVal = 2
            End Select

            RetVal = GetRegistryValue(_regKeyApp, GestureNum.ToString, RetVal)
            ' The key is closed only on the success branch, because only there was it opened.
            _regKeyApp.Close()
        Else
            RetVal = -1
        End If

        Return RetVal

    End Function


    Public Sub PenGestureAction(GestureNum As Integer)

        ' Whatever GetRegValue returns, including -1, goes straight to PenGestureProcess.
        PenGestureProcess(GetRegValue(GestureNum))

    End Sub

End Class
