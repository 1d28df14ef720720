''' <summary>
''' Carries one login's values (user identity, group password, user type, form state, title, stream
''' name, paper flag, target path, selected indexes and image path) between the code that fills it
''' and the code that reads it. Each value is written through a set-only property and read back
''' through a separate get-only one, with no validation. Selected indexes can be appended one at a
''' time or replaced as a whole list, and Clear resets only that list.
''' </summary>
Public NotInheritable Class ObvanorLoginInfoData
    Private m_UserId As String = ""
    Private m_UserName As String = ""
    Private m_GroupPwd As String = ""
    Private m_UserType As Module_Network.UserType
    ''' <summary>
    ''' The two enum-typed fields are read and written as Integer, relying on implicit conversion,
    ''' so any integer can be stored, including one with no matching enum member.
    ''' </summary>
    Private m_nState As Miralix.Module_Network.LoginFormState
    Private m_sTitle As String = ""
    Private m_sStreamName As String = ""
    Private m_bPaper As Boolean
    Private m_FileTargetPath As String = ""
    ''' <summary>
    ''' Stays Nothing until SetSelectedIndex or SetSelectedIndexes runs, so GetSelectedIndexes can
    ''' return Nothing.
    ''' </summary>
    Private m_nSelectedIndexes As List(Of Integer)
    Private m_UserImgPath As String = ""
    Public ReadOnly Property GetState As Integer
        Get
            Return m_nState
        End Get
    End Property
    Public ReadOnly Property GetTitle As String
        Get
            Return m_sTitle
        End Get
    End Property
    Public ReadOnly Property GetStreamName As String
        Get
            Return m_sStreamName
        End Get
    End Property
    Public ReadOnly Property GetUserID As String
        Get
            Return m_UserId
        End Get
    End Property
    Public ReadOnly Property GetUserName As String
        Get
            Return m_UserName
        End Get
    End Property
    Public ReadOnly Property GetGroupPwd As String
        Get
            Return m_GroupPwd
        End Get
    End Property
    Public ReadOnly Property GetUserType As Integer
        Get
            Return m_UserType
        End Get
    End Property
    Public ReadOnly Property GetTargetPath As String
        Get
            Return m_FileTargetPath
        End Get
    End Property
    ''' <summary>
    ''' Returns the stored list itself, not a copy, so a caller's changes alter this object's
    ''' selection.
    ''' </summary>
    Public ReadOnly Property GetSelectedIndexes As List(Of Integer)
        Get
            Return m_nSelectedIndexes
        End Get
    End Property
    Public ReadOnly Property GetUserImgPath As String
        Get
            Return m_UserImgPath
        End Get
    End Property
    Public WriteOnly Property SetState As Integer
        Set(ByVal nVal As Integer)
            m_nState = nVal
        End Set
    End Property
    Public WriteOnly Property SetTitle As String
        Set(ByVal vVal As String)
            m_sTitle = vVal
        End Set
    End Property
    Public WriteOnly Property SetStreamName As String
        Set(ByVal vVal As String)
            m_sStreamName = vVal
        End Set
    End Property
    Public WriteOnly Property SetTargetPath As String
        Set(ByVal vVal As String)
            m_FileTargetPath = vVal
        End Set
    End Property
    Public WriteOnly Property SetUserType As Integer
        Set(ByVal nVal As Integer)
            m_UserType = nVal
        End Set
    End Property
    Public WriteOnly Property SetUserID As String
        Set(ByVal vVal As String)
            m_UserId = vVal
        End Set
    End Property
    Public WriteOnly Property SetUserName As String
        Set(ByVal vVal As String)
            m_UserName = vVal
        End Set
    End Property
    Public WriteOnly Property SetGroupPwd As String
        Set(ByVal vVal As String)
            m_GroupPwd = vVal
        End Set
    End Property
    Public WriteOnly Property SetUserImgPath As String
        Set(ByVal vVal As String)
            m_UserImgPath = vVal
        End Set
    End Property
    Public WriteOnly Property SetSelectedIndex As Integer
        Set(ByVal vVal As Integer)
            ' Creates the list on first use. For example, setting 3 and then 5 on a fresh object
            ' gives {3, 5}.
            If (m_nSelectedIndexes Is Nothing) Then
                m_nSelectedIndexes = New List(Of Integer)
            End If
            m_nSelectedIndexes.Add(vVal)
        End Set
    End Property

    ''' <summary>
    ''' Stores the caller's list reference, so later appends change that list too. Passing Nothing
    ''' makes the next SetSelectedIndex start a new list.
    ''' </summary>
    Public WriteOnly Property SetSelectedIndexes As List(Of Integer)
        Set(ByVal vVal As List(Of Integer))
            m_nSelectedIndexes = vVal
        End Set
    End Property

    Public Property IsPaper As Boolean
        Get
            Return m_bPaper
        End Get
        Set(ByVal bVal As Boolean)
            m_bPaper = bVal
        End Set
    End Property

    Public Sub Clear()
        ' Empties the existing list in place and leaves every other field as it was. A list shared
        ' through SetSelectedIndexes is emptied for its other holders as well.
        If Not m_nSelectedIndexes Is Nothing Then m_nSelectedIndexes.Clear()
    End Sub
End Class
