' Stand-in for Outlook, a host program that can't be had here. CreateObject("Outlook.Application") finds it through
' its ProgId. A mail that the program shows (Display) is recorded instead: a folder under the folder that the
' environment variable MIRALIX_OUTLOOK_DIR names (default: <LocalApplicationData>/Miralix/Outlook), holding mail.txt
' (To, Subject, Importance, then the body) and a copy of each attachment.
Option Strict On

Imports System.IO

Namespace Global.Microsoft.Office.Interop.Outlook
    <System.Runtime.InteropServices.ProgId("Outlook.Application")> _
    Public Class OutlookApplication
        Implements Application

        ''' <summary>
        ''' ItemType is ignored, so every call returns a new mail item, whatever item type is
        ''' requested.
        ''' </summary>
        Public Function CreateItem(ItemType As OlItemType) As Object Implements _Application.CreateItem
            Return New OutlookMailItem()
        End Function
    End Class

    Public Class OutlookMailItem
        Implements MailItem

        ''' <summary>
        ''' Display reads this collection's Files list, so only paths added through Attachments.Add
        ''' are copied and listed in mail.txt.
        ''' </summary>
        Private ReadOnly m_Attachments As New OutlookAttachments()

        Public ReadOnly Property Attachments As Attachments Implements _MailItem.Attachments
            Get
                Return m_Attachments
            End Get
        End Property
        Public Property Body As String = String.Empty Implements _MailItem.Body
        Public Property Importance As OlImportance = OlImportance.olImportanceNormal Implements _MailItem.Importance
        Public Property Subject As String = String.Empty Implements _MailItem.Subject
        ''' <summary>
        ''' HTMLBody and BodyFormat are kept on the item, but Display writes only Body to mail.txt.
        ''' </summary>
        Public Property HTMLBody As String = String.Empty Implements _MailItem.HTMLBody
        Public Property [To] As String = String.Empty Implements _MailItem.To
        Public Property BodyFormat As OlBodyFormat = OlBodyFormat.olFormatPlain Implements _MailItem.BodyFormat

        ''' <summary>
        ''' Modal is ignored. Each call writes a new folder named by the current UTC tick count, so
        ''' showing the same item twice records it twice.
        ''' </summary>
        Public Sub Display(Optional Modal As Object = Nothing) Implements _MailItem.Display
            Dim folder As String = Environment.GetEnvironmentVariable("MIRALIX_OUTLOOK_DIR")
            ' Both an unset and an empty variable fall back to the per-user default folder.
            If String.IsNullOrEmpty(folder) Then folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Miralix", "Outlook")
            Dim mailDir As String = Path.Combine(folder, DateTime.UtcNow.Ticks.ToString())
            ' CreateDirectory also creates any missing parent folders, so the base folder need not
            ' exist beforehand.
            Directory.CreateDirectory(mailDir)
            Dim text As New System.Text.StringBuilder()
            text.AppendLine("To: " & [To]).AppendLine("Subject: " & Subject).AppendLine("Importance: " & Importance.ToString())
            ' Attachments are handled in the order they were added. Because copies overwrite, two
            ' sources with the same file name leave one copy, while mail.txt lists both.
            For Each file As String In m_Attachments.Files
                text.AppendLine("Attachment: " & Path.GetFileName(file))
                System.IO.File.Copy(file, Path.Combine(mailDir, Path.GetFileName(file)), True)
            Next
            ' A blank line separates the header lines from the body.
            text.AppendLine().Append(Body)
            System.IO.File.WriteAllText(Path.Combine(mailDir, "mail.txt"), text.ToString())
        End Sub
    End Class

    Public Class OutlookAttachments
        Implements Attachments

        ''' <summary>
        ''' Holds each Source exactly as it was passed. A path is checked only when Display copies
        ''' the file.
        ''' </summary>
        Friend ReadOnly Files As New List(Of String)

        ''' <summary>
        ''' Index is ignored, and each read returns a new, empty attachment.
        ''' </summary>
        Public ReadOnly Property Item(Index As Object) As Attachment Implements Attachments.Item
            Get
                Return New OutlookAttachment()
            End Get
        End Property

        Public Function Add(Source As Object, Optional Type As Object = Nothing, Optional Position As Object = Nothing, Optional DisplayName As Object = Nothing) As Attachment Implements Attachments.Add
            ' Source must convert to a String, since it is stored as a file path.
            Files.Add(CStr(Source))
            Return New OutlookAttachment()
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' Enumeration yields the stored path strings, not Attachment objects.
            Return Files.GetEnumerator()
        End Function
    End Class

    Public Class OutlookAttachment
        Implements Attachment
    End Class
End Namespace
