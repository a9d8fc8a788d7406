''' <summary>
''' Holds one working copy of the add-in's data set schema together with the state for the mail
''' currently open: the address, the sender's name, the matched contact's key, name, descriptor and
''' status, and whether the sender has been checked. FindContact fills the contact fields from the
''' server by matching the address against either email column, and clears the key when nothing
''' matches.
''' </summary>
Public Class RSModel
    Public dsData As DataSet
    Private contactRef As String = ""
    Private contactName As String
    Private contactDescriptor As Integer
    Private contactStatus As String
    Private mailAddress As String = ""
    Private checked As Boolean = False
    Private mailSender As String
    Private dvSectors As DataView
    Private shortUser As String = ""
    ''' <summary>
    ''' {0} is used twice, so the same escaped address is matched against Email and Email2 with
    ''' backslash as the LIKE escape character.
    ''' </summary>
    Private lookup As String = "Select ContactId, DisplayName, Descriptor, ContactStatus " & _
                                 "From Contacts Where EMail LIKE '{0}' ESCAPE '\' OR Email2 Like '{0}' ESCAPE '\'"

    Public Sub New()
        ' Clone copies the tables and columns but no rows, so each model starts empty.
        dsData = Globals.ThisAddIn.dsData.Clone()
    End Sub

    Public Property IsChecked() As Boolean
        Get
            Return checked
        End Get
        Set(ByVal Value As Boolean)
            checked = Value
        End Set
    End Property

    Public Property EmailAddress() As String
        Get
            Return mailAddress
        End Get
        Set(ByVal Value As String)
            mailAddress = Value
        End Set
    End Property

    Public Property ContactId() As String
        Get
            Return contactRef
        End Get
        Set(ByVal Value As String)
            contactRef = Value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return contactName
        End Get
        Set(ByVal Value As String)
            contactName = Value
        End Set
    End Property

    Public Property Descriptor() As Integer
        Get
            Return contactDescriptor
        End Get
        Set(ByVal Value As Integer)
            contactDescriptor = Value
        End Set
    End Property

    Public ReadOnly Property Status() As String
        Get
            Return contactStatus
        End Get
    End Property

    Public Property SenderName() As String
        Get
            Return mailSender
        End Get
        Set(ByVal Value As String)
            mailSender = Value
        End Set
    End Property

    Public Property ShortUsername() As String
        Get
            Return shortUser
        End Get
        Set(ByVal Value As String)
            shortUser = Value
        End Set
    End Property

    Public Function FindContact(ByVal emailAddr As String) As Boolean


        Dim dtContacts As DataTable
        Dim safeAddr As String = ""
        If emailAddr IsNot Nothing Then safeAddr = emailAddr.Replace("'", "''").Replace("\", "\\").Replace("%", "\%").Replace("_", "\_").Replace("[", "\[")
        If safeAddr = "" Then
            contactRef = ""
            Return False
        End If

        dtContacts = Globals.ThisAddIn.DataServer.SQLQuery(String.Format(lookup, safeAddr))
        If dtContacts.Rows.Count = 0 Then
            contactRef = ""
            dtContacts.Dispose()
            Return False
        End If
        ' When several contacts match, only the first row returned is used.
        contactRef = dtContacts.Rows(0)(0).ToString()
        contactName = dtContacts.Rows(0)(1).ToString()
        contactDescriptor = CInt(dtContacts.Rows(0)(2).ToString())
        contactStatus = dtContacts.Rows(0)(3).ToString()
        dtContacts.Dispose()
        Return True
    End Function 'FindContact
End Class
