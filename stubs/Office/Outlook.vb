' Stand-in for Microsoft Outlook driven over COM: CreateObject("Outlook.Application") (ProgId below) and
' the Microsoft.Office.Interop.Outlook.Application type. There is no COM and no Outlook here: the items
' are kept as XML files, one sub-folder per Outlook folder (Calendar, Contacts, Tasks, Drafts, Outbox,
' Inbox), under the folder named by the environment variable OUTLOOK_STUB_FOLDER (default
' <temp>/Outlook). Display shows no window: it makes the item the current one of ActiveInspector and
' keeps it as a user would, saved again on each later change. Only the members the program calls.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Outlook

    <ProgId("Outlook.Application")>
    Public Class Application
        Private Shared ReadOnly _Explorer As New Explorer

        ''' <summary>
        ''' 0 mail, 1 appointment, 2 contact, 3 task (OlItemType).
        ''' </summary>
        Public Function CreateItem(ItemType As Integer) As Object
            Select Case ItemType
                Case 0 : Return New MailItem
                Case 1 : Return New AppointmentItem
                Case 2 : Return New ContactItem
                Case 3 : Return New TaskItem
            End Select
            Throw New ArgumentException("Type d'élément Outlook non géré : " & ItemType)
        End Function

        Public Function GetNamespace(Type As String) As [NameSpace]
            Return New [NameSpace]
        End Function

        Public Function ActiveInspector() As Inspector
            Return If(Inspector.Current Is Nothing, Nothing, New Inspector)
        End Function

        Public Function ActiveExplorer() As Explorer
            Return _Explorer
        End Function

        Public Function ActiveWindow() As Object
            ' The explorer is returned even while an item is displayed, whereas Outlook gives the
            ' window in front, which is an Inspector when an item's window is on top.
            Return _Explorer
        End Function
    End Class

    Public Class Inspector
        Friend Shared Current As Object

        Public ReadOnly Property CurrentItem As Object
            Get
                Return Current
            End Get
        End Property
    End Class

    Public Class Explorer
        Public Property Selection As New List(Of Object)
        Public Property ActiveInlineResponse As Object = Nothing

        Public Sub ClearSearch()
            Selection.Clear()
        End Sub

        ''' <summary>
        ''' Selects the Inbox items whose subject or body holds Query.
        ''' </summary>
        Public Sub Search(Query As String, Scope As Integer)
            ' Scope is ignored and only the Inbox is searched. Outlook's scope can also cover the
            ' current folder, every folder or other stores.
            Selection = New MAPIFolder(6).Items.Where(Function(x) (x.Subject & " " & x.Body).IndexOf(Query, StringComparison.OrdinalIgnoreCase) >= 0).Cast(Of Object).ToList
        End Sub

        ''' <summary>
        ''' Display and Activate do nothing here, whereas Outlook shows the explorer window and
        ''' brings it to the front.
        ''' </summary>
        Public Sub Display()
        End Sub

        Public Sub Activate()
        End Sub
    End Class

    Public Class [NameSpace]
        Public ReadOnly Property Accounts As New Accounts

        Public Function GetDefaultFolder(FolderType As Integer) As MAPIFolder
            Return New MAPIFolder(FolderType)
        End Function
    End Class

    Public Class Accounts
        Inherits List(Of Account)

        Public Sub New()
            Add(New Account(Environment.UserName & "@localhost"))
        End Sub

        ''' <summary>
        ''' Outlook collections count from 1.
        ''' </summary>
        Public Shadows Function Item(Index As Integer) As Account
            Return Me(Index - 1)
        End Function
    End Class

    Public Class Account
        Public ReadOnly Property SmtpAddress As String

        Public Sub New(Address As String)
            SmtpAddress = Address
        End Sub
    End Class

    Public Class MAPIFolder
        Public ReadOnly Property FolderType As Integer

        Public Sub New(Type As Integer)
            FolderType = Type
        End Sub

        Public ReadOnly Property FolderPath As String
            Get
                Dim Names As New Dictionary(Of Integer, String) From {{4, "Outbox"}, {5, "Sent"}, {6, "Inbox"}, {9, "Calendar"}, {10, "Contacts"}, {13, "Tasks"}, {16, "Drafts"}}
                Dim Root As String = Environment.GetEnvironmentVariable("OUTLOOK_STUB_FOLDER")
                If String.IsNullOrEmpty(Root) Then Root = Path.Combine(Path.GetTempPath(), "Outlook")
                Return Path.Combine(Root, If(Names.ContainsKey(FolderType), Names(FolderType), FolderType.ToString))
            End Get
        End Property

        Public ReadOnly Property Items As Items
            Get
                Dim L As New Items
                If Directory.Exists(FolderPath) Then
                    For Each F As String In Directory.GetFiles(FolderPath, "*.xml").OrderBy(Function(x) x)
                        L.Add(OutlookItem.Load(F))
                    Next
                End If
                Return L
            End Get
        End Property
    End Class

    Public Class Items
        Inherits List(Of OutlookItem)

        ''' <summary>
        ''' Filter "[Property]='value'": the first item whose property has that value, or Nothing.
        ''' </summary>
        Public Shadows Function Find(Filter As String) As Object
            ' Only a single equality test on one property is understood. Outlook filters can also
            ' join tests with And or Or and use other operators, and these throw here.
            Dim M As Match = Regex.Match(Filter, "^\s*\[(\w+)\]\s*=\s*'(.*)'\s*$")
            If Not M.Success Then Throw New ArgumentException("Filtre non géré : " & Filter)
            Return FirstOrDefault(Function(x)
                                      Dim P As PropertyInfo = x.GetType.GetProperty(M.Groups(1).Value, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                                      Return P IsNot Nothing AndAlso CStr(P.GetValue(x)) = M.Groups(2).Value.Replace("''", "'")
                                  End Function)
        End Function
    End Class

    Public Class Recipients
        Inherits List(Of String)
    End Class

    Public Class Attachments
        Inherits List(Of String)
    End Class

    ''' <summary>
    ''' An item is saved as one XML file named after its EntryID in the folder of its kind; its
    ''' public read/write properties are the content.
    ''' </summary>
    Public MustInherit Class OutlookItem
        ''' <summary>
        ''' Set as soon as the item is created and writable, whereas Outlook gives a new item its
        ''' read-only EntryID only once it is saved.
        ''' </summary>
        Public Property EntryID As String = Guid.NewGuid.ToString("N")
        Private _Subject As String = ""
        Public Property Subject As String
            Get
                Return _Subject
            End Get
            Set(value As String)
                _Subject = value : Changed()
            End Set
        End Property
        Private _Body As String = ""
        Public Property Body As String
            Get
                Return _Body
            End Get
            Set(value As String)
                _Body = value : Changed()
            End Set
        End Property
        Private _Importance As Integer = 1
        Public Property Importance As Integer
            Get
                Return _Importance
            End Get
            Set(value As Integer)
                _Importance = value : Changed()
            End Set
        End Property
        Public Property Categories As String = ""
        Protected MustOverride ReadOnly Property FolderType As Integer

        Public Sub Save()
            SaveIn(FolderType)
        End Sub

        Public Sub Display()
            Inspector.Current = Me
            Save()
        End Sub

        ''' <summary>
        ''' A displayed item is open in its window: what is set on it afterwards is saved at once.
        ''' </summary>
        Protected Sub Changed()
            If Inspector.Current Is Me Then Save()
        End Sub

        Public Sub SaveAs(FileName As String, Optional Type As Object = Nothing)
            ' Type is ignored and the file is always this XML, whereas Outlook writes the format
            ' that Type names, such as a .msg or a text file.
            ToXml.Save(FileName)
        End Sub

        Protected Sub SaveIn(Folder As Integer)
            Dim Dir As String = New MAPIFolder(Folder).FolderPath
            Directory.CreateDirectory(Dir)
            ToXml.Save(Path.Combine(Dir, EntryID & ".xml"))
        End Sub

        Private Function ToXml() As XElement
            Dim X As New XElement("Item", New XAttribute("Type", [GetType].Name))
            For Each P As PropertyInfo In [GetType].GetProperties.Where(Function(Prop) Prop.CanRead And Prop.CanWrite)
                Dim V As Object = P.GetValue(Me)
                If TypeOf V Is List(Of String) Then
                    X.Add(New XElement(P.Name, CType(V, List(Of String)).Select(Function(s) New XElement("Value", s))))
                ElseIf TypeOf V Is Account Then
                    X.Add(New XElement(P.Name, CType(V, Account).SmtpAddress))
                ElseIf TypeOf V Is Date Then
                    X.Add(New XElement(P.Name, CDate(V).ToString("o", CultureInfo.InvariantCulture)))
                ElseIf V IsNot Nothing Then
                    X.Add(New XElement(P.Name, Convert.ToString(V, CultureInfo.InvariantCulture)))
                End If
            Next
            Return X
        End Function

        Friend Shared Function Load(FileName As String) As OutlookItem
            Dim X As XElement = XElement.Load(FileName)
            Dim It As OutlookItem = CType(Activator.CreateInstance(GetType(OutlookItem).Assembly.GetType(GetType(OutlookItem).Namespace & "." & X.@Type)), OutlookItem)
            For Each E As XElement In X.Elements
                Dim P As PropertyInfo = It.GetType.GetProperty(E.Name.LocalName)
                If P Is Nothing OrElse Not P.CanWrite Then Continue For
                If GetType(List(Of String)).IsAssignableFrom(P.PropertyType) Then
                    CType(P.GetValue(It), List(Of String)).AddRange(E.Elements("Value").Select(Function(v) v.Value))
                ElseIf P.PropertyType Is GetType(Account) Then
                    P.SetValue(It, New Account(E.Value))
                ElseIf P.PropertyType Is GetType(Date) Then
                    P.SetValue(It, Date.Parse(E.Value, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind))
                Else
                    P.SetValue(It, Convert.ChangeType(E.Value, P.PropertyType, CultureInfo.InvariantCulture))
                End If
            Next
            Return It
        End Function
    End Class

    Public Class MailItem
        Inherits OutlookItem
        Private _To As String = ""
        Public Property [To] As String
            Get
                Return _To
            End Get
            Set(value As String)
                _To = value : Changed()
            End Set
        End Property
        Private _CC As String = ""
        Public Property CC As String
            Get
                Return _CC
            End Get
            Set(value As String)
                _CC = value : Changed()
            End Set
        End Property
        Private _BCC As String = ""
        Public Property BCC As String
            Get
                Return _BCC
            End Get
            Set(value As String)
                _BCC = value : Changed()
            End Set
        End Property
        ''' <summary>
        ''' 1 plain text, 2 HTML (Outlook's default).
        ''' </summary>
        Private _BodyFormat As Integer = 2
        Public Property BodyFormat As Integer
            Get
                Return _BodyFormat
            End Get
            Set(value As Integer)
                _BodyFormat = value : Changed()
            End Set
        End Property
        Private _HTMLBody As String = ""
        ''' <summary>
        ''' Body, HTMLBody and BodyFormat are unlinked here, whereas setting HTMLBody in Outlook
        ''' also updates Body and BodyFormat.
        ''' </summary>
        Public Property HTMLBody As String
            Get
                Return _HTMLBody
            End Get
            Set(value As String)
                _HTMLBody = value : Changed()
            End Set
        End Property
        ''' <summary>
        ''' Only paths are kept, whereas Outlook copies the file's content into the item when it is
        ''' attached.
        ''' </summary>
        Public Property Attachments As New Attachments
        Private _OriginatorDeliveryReportRequested As Boolean
        Public Property OriginatorDeliveryReportRequested As Boolean
            Get
                Return _OriginatorDeliveryReportRequested
            End Get
            Set(value As Boolean)
                _OriginatorDeliveryReportRequested = value : Changed()
            End Set
        End Property
        Private _ReadReceiptRequested As Boolean
        Public Property ReadReceiptRequested As Boolean
            Get
                Return _ReadReceiptRequested
            End Get
            Set(value As Boolean)
                _ReadReceiptRequested = value : Changed()
            End Set
        End Property
        Private _SendUsingAccount As Account
        Public Property SendUsingAccount As Account
            Get
                Return _SendUsingAccount
            End Get
            Set(value As Account)
                _SendUsingAccount = value : Changed()
            End Set
        End Property

        Protected Overrides ReadOnly Property FolderType As Integer = 16

        ''' <summary>
        ''' Moves the mail from Drafts to Outbox.
        ''' </summary>
        Public Sub Send()
            Dim Draft As String = Path.Combine(New MAPIFolder(16).FolderPath, EntryID & ".xml")
            If File.Exists(Draft) Then File.Delete(Draft)
            ' The mail stays in Outbox for good, whereas Outlook goes on to send it and moves it
            ' to Sent Items.
            SaveIn(4)
            If Inspector.Current Is Me Then Inspector.Current = Nothing
        End Sub
    End Class

    Public Class AppointmentItem
        Inherits OutlookItem
        ''' <summary>
        ''' Start, End and Duration are three unlinked values here, whereas Outlook keeps End at
        ''' Start plus Duration minutes and updates one when another is set.
        ''' </summary>
        Public Property Start As Date
        Public Property [End] As Date
        Public Property Duration As Integer
        Public Property AllDayEvent As Boolean
        Public Property Location As String = ""
        ''' <summary>
        ''' 1 makes it a meeting with Recipients.
        ''' </summary>
        Public Property MeetingStatus As Integer
        Public Property Recipients As New Recipients

        Protected Overrides ReadOnly Property FolderType As Integer = 9
    End Class

    Public Class ContactItem
        Inherits OutlookItem
        Public Property CustomerID As String = ""
        Public Property CompanyName As String = ""
        ''' <summary>
        ''' FullName and FirstName are unlinked, whereas Outlook splits a FullName it is given into
        ''' FirstName, LastName and the other name parts.
        ''' </summary>
        Public Property FullName As String = ""
        Public Property FirstName As String = ""
        Public Property BusinessAddressStreet As String = ""
        Public Property BusinessAddressPostalCode As String = ""
        Public Property BusinessAddressCity As String = ""
        Public Property BusinessAddressCountry As String = ""
        Public Property BusinessTelephoneNumber As String = ""
        Public Property BusinessFaxNumber As String = ""
        Public Property MobileTelephoneNumber As String = ""
        Public Property Email1Address As String = ""
        Public Property BusinessHomePage As String = ""

        Protected Overrides ReadOnly Property FolderType As Integer = 10
    End Class

    Public Class TaskItem
        Inherits OutlookItem
        Public Property Companies As String = ""
        Public Property ContactNames As String = ""

        Protected Overrides ReadOnly Property FolderType As Integer = 13
    End Class
End Namespace
