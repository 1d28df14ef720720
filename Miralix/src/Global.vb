' Allocates fixed 40-byte identifier buffers inside the message values that three classes hold as
' private fields, and picks a combo box data template according to where an item is being drawn.
' Each constructor sizes only its own field's identifier array.
Imports System.Net.Json
Imports System.Data.SQLite
Imports System.Web.Script.Serialization
Imports System.Windows
Imports System.Windows.Controls
Imports AdvImageProc.ImageAdvProc
Imports CButtonLib

''' <summary>
''' ValroLix Firm Comunication Message (PNFMSG)
''' </summary>
Public Class PNFMSG_UsrDoc
    Private m_reqUsrSeq As MSG_UsrDoc
    Public Sub New()
        ' New Byte(39) {} gives 40 elements, indices 0 to 39, because a Visual Basic array bound
        ' is the last index rather than the length.
        m_reqUsrSeq.trgId = New Byte(39) {}
    End Sub
End Class
Partial Public Class PNFMSG_BootUsr
    Private m_reqUsrSeq As MSG_BootUsr
    Public Sub New()
        m_reqUsrSeq.usrId = New Byte(39) {}
    End Sub
End Class
Public Class PNFMSG_BootAll
    Private m_reqUsrSeq As MSG_BootAll
    Public Sub New()
        m_reqUsrSeq.grupId = New Byte(39) {}
    End Sub
End Class

Public Class ComboBoxItemTemplateSelector
    Inherits DataTemplateSelector
    ''' <summary>
    ''' The container is cast straight to ContentPresenter, so any other container type throws
    ''' InvalidCastException.
    ''' </summary>
    Public Overrides Function SelectTemplate(ByVal item As Object, ByVal container As DependencyObject) As DataTemplate
        Dim itemAsContentPresenter = DirectCast(container, ContentPresenter)
        Dim itemTemplate As DataTemplate
        Dim templateParent As Object = itemAsContentPresenter.TemplatedParent
        ' A presenter whose templated parent is the ComboBox itself draws the closed selection
        ' box. Any other parent gets the expanded template. FindResource throws if either key is
        ' missing from the resource scope.
        If TypeOf templateParent Is ComboBox Then
            'The combobox header.
            itemTemplate = DirectCast(itemAsContentPresenter.FindResource("ServerComboCollapsed"), DataTemplate)
        Else
            'The combo box item.
            itemTemplate = DirectCast(itemAsContentPresenter.FindResource("ServerComboExpanded"), DataTemplate)
        End If
        Return itemTemplate
    End Function
End Class
