' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook): only the members the add-in calls.
' The host fills them from .eml files. MailItem.SaveAs writes the message as it was read: no MSG writer here.
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlAddressEntryUserType
        olExchangeUserAddressEntry
        olExchangeRemoteUserAddressEntry
        olSmtpAddressEntry
    End Enum

    Public Enum OlSaveAsType
        olMSG
    End Enum

    Public Class Application
        Private ReadOnly explorer As New Explorer()

        Public Function ActiveExplorer() As Explorer
            Return explorer
        End Function
    End Class

    Public Class Explorer
        ''' <summary>
        ''' The host and the tests assign this property, whereas Explorer.Selection is read-only in
        ''' Outlook.
        ''' </summary>
        Public Property Selection As New Selection(New Object() {})
    End Class

    Public Class Inspector
    End Class

    Public Class Selection
        Implements IEnumerable

        Private ReadOnly items As New List(Of Object)

        Public Sub New(ByVal selected As IEnumerable)
            For Each item As Object In selected
                items.Add(item)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Public Class MailItem
        Public Property Subject As String
        Public Property SenderName As String
        Public Property SenderEmailAddress As String
        Public Property SenderEmailType As String
        Public Property Sender As AddressEntry
        Public Property CreationTime As Date
        Public Property HTMLBody As String
        Public ReadOnly Property Recipients As New Recipients()
        ''' <summary>
        ''' This is a zero-based List, so Attachments(1) is the second attachment here; Outlook's
        ''' Attachments collection counts from 1.
        ''' </summary>
        Public ReadOnly Property Attachments As New List(Of Attachment)
        Friend Property RawMessage As Byte()

        Public Sub SaveAs(ByVal Path As String, ByVal Type As OlSaveAsType)
            File.WriteAllBytes(Path, RawMessage)
        End Sub
    End Class

    ''' <summary>The mail's recipients, counted from 1 as in Outlook.</summary>
    Public Class Recipients
        Friend ReadOnly List As New List(Of Recipient)

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Recipient
            Get
                Return List(Index - 1)
            End Get
        End Property
    End Class

    Public Class Recipient
        Public Property Address As String
        Public Property Name As String
    End Class

    Public Class Attachment
        Public Property FileName As String
        Public ReadOnly Property PropertyAccessor As New PropertyAccessor()
        Friend Property Data As Byte()

        Public Sub SaveAsFile(ByVal Path As String)
            File.WriteAllBytes(Path, Data)
        End Sub
    End Class

    Public Class PropertyAccessor
        Friend Const ContentIdTag As String = "http://schemas.microsoft.com/mapi/proptag/0x3712001F"
        ''' <summary>Nothing when the attachment has no content id: then, as in Outlook, GetProperty throws.</summary>
        Friend ContentId As String

        Public Function GetProperty(ByVal SchemaName As String) As Object
            If SchemaName = ContentIdTag AndAlso ContentId IsNot Nothing Then Return ContentId
            Throw New System.Runtime.InteropServices.COMException("Die Eigenschaft """ & SchemaName & """ ist unbekannt oder kann nicht gefunden werden.", &H8004010F)
        End Function
    End Class

    Public Class AddressEntry
        Public Property AddressEntryUserType As OlAddressEntryUserType
        Public Property ExchangeUser As ExchangeUser

        ''' <summary>
        ''' Returns whatever ExchangeUser holds, whatever the entry type, where Outlook returns
        ''' Nothing for entries that are not Exchange users.
        ''' </summary>
        Public Function GetExchangeUser() As ExchangeUser
            Return ExchangeUser
        End Function
    End Class

    Public Class ExchangeUser
        Public Property PrimarySmtpAddress As String
    End Class

End Namespace
