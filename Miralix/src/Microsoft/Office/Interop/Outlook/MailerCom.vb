' Declares local Outlook COM interop types so mail can be composed in Outlook without referencing
' the full interop assembly. Application carries CoClassAttribute, so New Application creates the
' coclass it names, and CreateItem on it returns a plain Object marshalled as IDispatch. Under
' Option Strict On, that Object must be cast explicitly to MailItem before Subject, To, Body or
' HTMLBody, BodyFormat, Importance and Attachments can be set and Display called. The enums supply
' the numeric codes these members pass across the COM boundary.
Option Strict On
Option Explicit On

Imports Miralix
Namespace Global.Microsoft.Office.Interop.Outlook
    ''' <summary>
    ''' Only CreateItem is declared. Application, below, shares this GUID and inherits this
    ''' interface, adding the coclass link, so callers work through Application rather than this
    ''' interface directly.
    ''' </summary>
    <System.Runtime.InteropServices.ComImportAttribute(), _
     System.Runtime.InteropServices.GuidAttribute("00063001-0000-0000-C000-000000000046"), _
     System.Runtime.InteropServices.TypeIdentifierAttribute()> _
    Public Interface _Application

        ''' <remarks/>
        <System.Runtime.InteropServices.DispIdAttribute(266)> _
        Function CreateItem(<System.Runtime.InteropServices.InAttribute()> ByVal ItemType As Outlook.OlItemType) As <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)> Object
    End Interface
End Namespace

Namespace Global.Microsoft.Office.Interop.Outlook
    ''' <summary>
    ''' Each member keeps the DispIdAttribute value that ties it to its Outlook counterpart, so
    ''' those numbers must not be edited. Display's optional Modal argument is an Object marshalled
    ''' as a VARIANT, so leaving it Nothing sends an empty VARIANT. HTMLBody and Body are separate
    ''' properties, and BodyFormat selects among the OlBodyFormat codes.
    ''' </summary>
    <System.Runtime.InteropServices.ComImportAttribute(), _
     System.Runtime.InteropServices.GuidAttribute("00063034-0000-0000-C000-000000000046"), _
     System.Runtime.InteropServices.TypeIdentifierAttribute()> _
    Public Interface _MailItem

        ''' <remarks/>
        <System.Runtime.InteropServices.DispIdAttribute(63509)> _
        ReadOnly Property Attachments() As Outlook.Attachments

        ''' <remarks/>
        <System.Runtime.InteropServices.DispIdAttribute(37120)> _
        Property Body() As String

        ''' <remarks/>
        <System.Runtime.InteropServices.DispIdAttribute(23)> _
        Property Importance() As Outlook.OlImportance

        ''' <remarks/>
        <System.Runtime.InteropServices.DispIdAttribute(55)> _
        Property Subject() As String

        ''' <remarks/>
        <System.Runtime.InteropServices.DispIdAttribute(61606)> _
        Sub Display(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)> Optional ByVal Modal As Object = Nothing)

        ''' <remarks/>
        <System.Runtime.InteropServices.DispIdAttribute(62468)> _
        Property HTMLBody() As String

        ''' <remarks/>
        <System.Runtime.InteropServices.DispIdAttribute(3588)> _
        Property [To]() As String

        ''' <remarks/>
        <System.Runtime.InteropServices.DispIdAttribute(64073)> _
        Property BodyFormat() As Outlook.OlBodyFormat
    End Interface
End Namespace

Namespace Global.Microsoft.Office.Interop.Outlook
    ''' <remarks/>
    <System.Runtime.InteropServices.ComImportAttribute(), _
     System.Runtime.InteropServices.GuidAttribute("0006303C-0000-0000-C000-000000000046"), _
     System.Runtime.InteropServices.TypeIdentifierAttribute()> _
    Public Interface Attachments
        Inherits System.Collections.IEnumerable

        '''<returns>Attachment</returns>
        ''' <remarks/>
        <System.Runtime.InteropServices.DispIdAttribute(0)> _
        Default ReadOnly Property Item(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)> ByVal Index As Object) As <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)> Outlook.Attachment

        ''' <remarks/>
        <System.Runtime.InteropServices.DispIdAttribute(101)> _
        Function Add(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)> ByVal Source As Object, <System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)> Optional ByVal Type As Object = Nothing, <System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)> Optional ByVal Position As Object = Nothing, <System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)> Optional ByVal DisplayName As Object = Nothing) As <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)> Outlook.Attachment
    End Interface
End Namespace

Namespace Global.Microsoft.Office.Interop.Outlook
    ''' <summary>
    ''' TypeIdentifierAttribute matches this enum to the Outlook type-library enum by the scope GUID
    ''' and full name given, so only the numeric values cross to COM. Setting BodyFormat to
    ''' olFormatHTML, for example, sends 2.
    ''' </summary>
    <System.Runtime.InteropServices.TypeIdentifierAttribute("00062fff-0000-0000-c000-000000000046", "Microsoft.Office.Interop.Outlook.OlBodyFormat")> _
    Public Enum OlBodyFormat

        ''' <remarks/>
        olFormatUnspecified = 0

        ''' <remarks/>
        olFormatPlain = 1

        ''' <remarks/>
        olFormatHTML = 2

        ''' <remarks/>
        olFormatRichText = 3
    End Enum
End Namespace

Namespace Global.Microsoft.Office.Interop.Outlook
    ''' <summary>
    ''' Importance takes these codes directly, so olImportanceHigh reaches Outlook as 2.
    ''' </summary>
    <System.Runtime.InteropServices.TypeIdentifierAttribute("00062fff-0000-0000-c000-000000000046", "Microsoft.Office.Interop.Outlook.OlImportance")> _
    Public Enum OlImportance

        ''' <remarks/>
        olImportanceLow = 0

        ''' <remarks/>
        olImportanceNormal = 1

        ''' <remarks/>
        olImportanceHigh = 2
    End Enum

End Namespace

Namespace Global.Microsoft.Office.Interop.Outlook
    ''' <summary>
    ''' CreateItem receives one of these codes. Passing olMailItem (0) yields the object that is
    ''' cast to MailItem, while another kind, such as olContactItem (2), would not be a MailItem.
    ''' The values jump from 7 to 11 and must stay as listed.
    ''' </summary>
    <System.Runtime.InteropServices.TypeIdentifierAttribute("00062fff-0000-0000-c000-000000000046", "Microsoft.Office.Interop.Outlook.OlItemType")> _
    Public Enum OlItemType

        ''' <remarks/>
        olMailItem = 0

        ''' <remarks/>
        olAppointmentItem = 1

        ''' <remarks/>
        olContactItem = 2

        ''' <remarks/>
        olTaskItem = 3

        ''' <remarks/>
        olJournalItem = 4

        ''' <remarks/>
        olNoteItem = 5

        ''' <remarks/>
        olPostItem = 6

        ''' <remarks/>
        olDistributionListItem = 7

        ''' <remarks/>
        olMobileItemSMS = 11

        ''' <remarks/>
        olMobileItemMMS = 12
    End Enum

End Namespace

Namespace Global.Microsoft.Office.Interop.Outlook
    ''' <remarks/>
    <System.Runtime.InteropServices.ComImportAttribute(), _
     System.Runtime.InteropServices.GuidAttribute("00063001-0000-0000-C000-000000000046"), _
     System.Runtime.InteropServices.CoClassAttribute(GetType(OutlookApplication))> _
    Public Interface Application
        Inherits _Application
    End Interface

    ''' <remarks/>
    <System.Runtime.InteropServices.ComImportAttribute(), _
     System.Runtime.InteropServices.GuidAttribute("00063034-0000-0000-C000-000000000046"), _
     System.Runtime.InteropServices.TypeIdentifierAttribute()> _
    Public Interface MailItem
        Inherits _MailItem
    End Interface

    ''' <remarks/>
    <System.Runtime.InteropServices.ComImportAttribute(), _
     System.Runtime.InteropServices.GuidAttribute("00063007-0000-0000-C000-000000000046"), _
     System.Runtime.InteropServices.TypeIdentifierAttribute()> _
    Public Interface Attachment
    End Interface
End Namespace
