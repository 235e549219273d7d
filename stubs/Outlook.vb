' Stand-in for Microsoft Outlook, the host program that gOutlook drives late-bound through
' CreateObject / GetObject("Outlook.Application"). These machines have no Outlook, so this small
' replacement works over a local mail store: the folder named by the environment variable
' OUTLOOK_STORE (default ~/outlook-store), one subfolder per Outlook folder, one plain-text ".eml"
' file per message (header lines, a blank line, the body) with its attachments as files beside it.
'   Header lines: From (Name <address>), To, CC, BCC, Subject, Date (yyyy-MM-dd HH:mm),
'   Importance (Low/Normal/High), Unread (Yes/No), and one "Attachment: <file>" per attachment.
' An EntryID is the message file's path inside the store. The explorer's selection is the Inbox;
' PickFolder picks the folder named by OUTLOOK_PICK_FOLDER, else the Inbox. Display of a new message
' saves it in Drafts; Display of a stored message adds its EntryID to displayed.log in the store.
' Only the members that gOutlook's jobs call are here.
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' GetObject attaches to the running Outlook, which is this stand-in; any other class goes on to
''' Microsoft.VisualBasic's GetObject.
''' </summary>
Friend Module OutlookGetObject
    Friend Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
        If String.Equals([Class], "Outlook.Application", StringComparison.OrdinalIgnoreCase) Then Return OutlookApplication.Running
        Return Interaction.GetObject(PathName, [Class])
    End Function
End Module

<ComVisible(True), ProgId("Outlook.Application")>
Public Class OutlookApplication
    Friend Shared ReadOnly Running As New OutlookApplication

    Friend Shared ReadOnly Property StorePath As String
        Get
            Dim store As String = Environment.GetEnvironmentVariable("OUTLOOK_STORE")
            If String.IsNullOrEmpty(store) Then store = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "outlook-store")
            Return store
        End Get
    End Property

    Friend Shared Function StoreFolder(relativePath As String) As OutlookFolder
        Dim folderPath As String = Path.Combine(StorePath, relativePath)
        Directory.CreateDirectory(folderPath)
        Return New OutlookFolder(folderPath)
    End Function

    ''' <summary>
    ''' itemType is ignored here and a new mail item is always returned, whereas Outlook's
    ''' CreateItem makes an item of the requested type.
    ''' </summary>
    Public Function CreateItem(itemType As Integer) As OutlookMailItem
        Return New OutlookMailItem(Nothing)
    End Function

    Public ReadOnly Property Session As OutlookNameSpace
        Get
            Return New OutlookNameSpace
        End Get
    End Property

    ''' <summary>
    ''' The argument is ignored in this stub; Outlook's GetNamespace accepts only "MAPI".
    ''' </summary>
    Public Function GetNamespace(type As String) As OutlookNameSpace
        Return New OutlookNameSpace
    End Function

    Public ReadOnly Property ActiveExplorer As OutlookExplorer
        Get
            Return New OutlookExplorer
        End Get
    End Property
End Class

Public Class OutlookNameSpace
    ''' <summary>
    ''' Logon does nothing in this stub, whereas Outlook's NameSpace.Logon logs on to a mail
    ''' profile.
    ''' </summary>
    Public Sub Logon()
    End Sub

    ''' <summary>
    ''' Name here is the operating-system user name, not the display name of Outlook's current user.
    ''' </summary>
    Public ReadOnly Property CurrentUser As OutlookRecipient
        Get
            Return New OutlookRecipient
        End Get
    End Property

    ''' <summary>Returns Nothing when no message has this EntryID.</summary>
    Public Function GetItemFromID(entryID As String) As OutlookMailItem
        Dim filePath As String = Path.Combine(OutlookApplication.StorePath, entryID)
        If entryID.EndsWith(".eml") AndAlso File.Exists(filePath) Then Return New OutlookMailItem(filePath)
        Return Nothing
    End Function

    Public Function PickFolder() As OutlookFolder
        Dim picked As String = Environment.GetEnvironmentVariable("OUTLOOK_PICK_FOLDER")
        If String.IsNullOrEmpty(picked) Then picked = "Inbox"
        Return OutlookApplication.StoreFolder(picked)
    End Function
End Class

Public Class OutlookRecipient
    Public ReadOnly Property Name As String
        Get
            Return Environment.UserName
        End Get
    End Property
End Class

Public Class OutlookExplorer
    Public ReadOnly Property Selection As OutlookCollection
        Get
            Return OutlookApplication.StoreFolder("Inbox").Items
        End Get
    End Property
End Class

''' <summary>A 1-based, enumerable collection, as Outlook's are.</summary>
Public Class OutlookCollection
    Implements IEnumerable

    Private ReadOnly _list As New List(Of Object)

    Friend Sub New(items As IEnumerable)
        For Each one In items
            _list.Add(one)
        Next
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _list.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As Object
        Get
            Return _list(index - 1)
        End Get
    End Property

    Protected Friend Sub AddItem(one As Object)
        _list.Add(one)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _list.GetEnumerator
    End Function
End Class

Public Class OutlookAttachments
    Inherits OutlookCollection

    Friend Sub New()
        MyBase.New(New Object() {})
    End Sub

    Public Sub Add(source As String)
        AddItem(New OutlookAttachment(source))
    End Sub
End Class

Public Class OutlookFolder
    Private ReadOnly _folderPath As String

    Friend Sub New(folderPath As String)
        _folderPath = folderPath
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Path.GetFileName(_folderPath.TrimEnd(Path.DirectorySeparatorChar))
        End Get
    End Property

    Public ReadOnly Property Folders As OutlookCollection
        Get
            Return New OutlookCollection(Directory.GetDirectories(_folderPath).OrderBy(Function(d) d).Select(Function(d) New OutlookFolder(d)))
        End Get
    End Property

    Public ReadOnly Property Items As OutlookCollection
        Get
            Return New OutlookCollection(Directory.GetFiles(_folderPath, "*.eml").OrderBy(Function(f) f).Select(Function(f) New OutlookMailItem(f)))
        End Get
    End Property
End Class

Public Class OutlookMailItem
    Private ReadOnly _filePath As String
    Private ReadOnly _headers As New List(Of KeyValuePair(Of String, String))

    Public Property Body As String = ""
    Public Property HTMLBody As String = ""
    Public ReadOnly Property Attachments As New OutlookAttachments

    ''' <summary>filePath Nothing makes a new, unsaved message.</summary>
    Friend Sub New(filePath As String)
        _filePath = filePath
        If filePath Is Nothing Then Return
        Dim lines As String() = File.ReadAllLines(filePath)
        Dim lineNum As Integer = 0
        Do While lineNum < lines.Length AndAlso lines(lineNum).Contains(":")
            Dim headerName As String = lines(lineNum).Substring(0, lines(lineNum).IndexOf(":"))
            Dim headerValue As String = lines(lineNum).Substring(headerName.Length + 1).Trim
            If headerName = "Attachment" Then
                Attachments.Add(Path.Combine(Path.GetDirectoryName(filePath), headerValue))
            Else
                _headers.Add(New KeyValuePair(Of String, String)(headerName, headerValue))
            End If
            lineNum += 1
        Loop
        Body = String.Join(vbCrLf, lines.Skip(lineNum + 1))
    End Sub

    Private Function Header(headerName As String) As String
        For Each one In _headers
            If one.Key = headerName Then Return one.Value
        Next
        Return ""
    End Function

    Private Sub SetHeader(headerName As String, headerValue As String)
        _headers.RemoveAll(Function(one) one.Key = headerName)
        _headers.Add(New KeyValuePair(Of String, String)(headerName, headerValue))
    End Sub

    Public ReadOnly Property [Class] As Integer
        Get
            Return OlObjectClass.olMail
        End Get
    End Property

    Public ReadOnly Property EntryID As String
        Get
            Return _filePath.Substring(OutlookApplication.StorePath.TrimEnd(Path.DirectorySeparatorChar).Length + 1).Replace(Path.DirectorySeparatorChar, "/"c)
        End Get
    End Property

    Public ReadOnly Property Parent As OutlookFolder
        Get
            Return New OutlookFolder(Path.GetDirectoryName(_filePath))
        End Get
    End Property

    Public ReadOnly Property SenderName As String
        Get
            Dim from As String = Header("From")
            If from.Contains("<") Then from = from.Substring(0, from.IndexOf("<")).Trim
            Return from
        End Get
    End Property

    Public ReadOnly Property SenderEmailAddress As String
        Get
            Dim from As String = Header("From")
            If from.Contains("<") Then Return from.Substring(from.IndexOf("<") + 1).TrimEnd(">"c)
            Return from
        End Get
    End Property

    Public Property [To] As String
        Get
            Return Header("To")
        End Get
        Set(value As String)
            SetHeader("To", value)
        End Set
    End Property

    Public Property CC As String
        Get
            Return Header("CC")
        End Get
        Set(value As String)
            SetHeader("CC", value)
        End Set
    End Property

    Public Property BCC As String
        Get
            Return Header("BCC")
        End Get
        Set(value As String)
            SetHeader("BCC", value)
        End Set
    End Property

    Public Property Subject As String
        Get
            Return Header("Subject")
        End Get
        Set(value As String)
            SetHeader("Subject", value)
        End Set
    End Property

    Public ReadOnly Property ReceivedTime As Date
        Get
            Return Date.Parse(Header("Date"), Globalization.CultureInfo.InvariantCulture)
        End Get
    End Property

    ''' <summary>0 Low, 1 Normal, 2 High.</summary>
    Public ReadOnly Property Importance As Integer
        Get
            Return Math.Max(0, Array.IndexOf({"Low", "Normal", "High"}, Header("Importance")))
        End Get
    End Property

    Public ReadOnly Property Unread As Boolean
        Get
            Return Header("Unread") = "Yes"
        End Get
    End Property

    ''' <summary>
    ''' This stub returns the mail item itself, whereas Outlook returns a separate Inspector object
    ''' for the item's window.
    ''' </summary>
    Public Function GetInspector() As Object
        Return Me
    End Function

    ''' <summary>
    ''' A new message is saved in Drafts, its attachments copied beside it; a stored message is
    ''' shown by recording its EntryID in displayed.log.
    ''' </summary>
    Public Sub Display()
        If _filePath IsNot Nothing Then
            File.AppendAllText(Path.Combine(OutlookApplication.StorePath, "displayed.log"), EntryID & vbLf)
            Return
        End If
        Dim drafts As String = Path.Combine(OutlookApplication.StorePath, "Drafts")
        Directory.CreateDirectory(drafts)
        Dim draftName As String = Date.Now.ToString("yyyyMMdd-HHmmss-") & Guid.NewGuid.ToString("N").Substring(0, 6)
        SetHeader("Date", Date.Now.ToString("yyyy-MM-dd HH:mm", Globalization.CultureInfo.InvariantCulture))
        Dim text As New Text.StringBuilder
        For Each one In _headers
            text.Append(one.Key & ": " & one.Value & vbLf)
        Next
        For Each attached As OutlookAttachment In Attachments
            Dim copyName As String = draftName & "-" & attached.FileName
            attached.SaveAsFile(Path.Combine(drafts, copyName))
            text.Append("Attachment: " & copyName & vbLf)
        Next
        text.Append(vbLf & If(HTMLBody.Length > 0, HTMLBody, Body))
        File.WriteAllText(Path.Combine(drafts, draftName & ".eml"), text.ToString)
    End Sub
End Class

Public Class OutlookAttachment
    Private ReadOnly _filePath As String

    Friend Sub New(filePath As String)
        _filePath = filePath
    End Sub

    Public ReadOnly Property FileName As String
        Get
            Return Path.GetFileName(_filePath)
        End Get
    End Property

    Public Sub SaveAsFile(savePath As String)
        File.Copy(_filePath, savePath, True)
    End Sub
End Class
