Imports System.IO
Imports Shell32
Imports EnInkDevice
Imports System.Net
Imports HqPage
Imports System.Data.SQLite
Imports NS_PSV_DATA_DB.PSV_DATA_DB
Imports Microsoft.VisualBasic.FileIO
Imports System.Net.NetworkInformation
Imports Evernote.EDAM.Type
Imports Evernote.NetSocket
Imports Evernote.Communications
Imports Evernote.NetSocket.BookCommunication

Partial Public Class MDIParent1forWPF
    Inherits System.Windows.Forms.Form

    '서버 연결 관련
    Public Class RequestState
        '비동기 상태 정보를 저장하는 응용 프로그램 정의 클래스입니다. 
        Private BUFFER_SIZE As Integer = 1024
        Public request As Net.HttpWebRequest = Nothing
        Public response As Net.HttpWebResponse
        Public streamResponse As IO.Stream = Nothing

        Public startPoint, endPoint As System.Drawing.Point
        Public LastAngle As Double
        Public PageNumber As Integer
        Public objSeq As Integer
        Public UserId As String
        Public objType As Integer
        ''' <summary>
        ''' Holds its own frmGround reference, separate from the outer form's frmGr field.
        ''' </summary>
        Public frmGr As frmGround
        ''' <summary>
        ''' Leaves every field at its default, so request and streamResponse stay Nothing until the
        ''' caller sets them.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class
#Region "공유노트 멤버"

    Public Delegate Sub DoProcess_Delegate(ByVal figArray As List(Of FigureMDI))

    Public Delegate Sub DoProcess_Delegate2(ByVal figArray As List(Of FigureMDI), ByVal IncVal As Boolean)

    '이후 처리 델리게이트
    Public Delegate Sub MenuLockDelegate(ByVal bWrite As Integer)


    ''' <summary>
    ''' SetConvertTextItem_Safe 델리게이트의 호출 목록에 있는 멤버들이 프로세스를 수행합니다. 
    ''' Control의 소유 되지 않은 스레드에서 Control을 수정하기 위해 사용
    ''' </summary>
    ''' <param name="bUsed"></param>
    ''' <remarks></remarks>
    Public Delegate Sub SetConvertTextItem_Safe(ByVal bUsed As Boolean)


    ''' <summary>
    ''' Returns an Integer so the result can pass back through a marshalled call.
    ''' </summary>
    Public Delegate Function SendMessageBox_Delegate(ByVal sMsg As String) As Integer


    Public Delegate Sub SetTitle_Delegate(ByVal sOpenFile As String)





    Public Delegate Sub penSleep_Delegate(ByVal bSleep As Boolean)

#End Region

End Class
