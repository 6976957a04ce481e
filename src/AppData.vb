''' <summary>
''' The program's settings and lists, read from its data file (XML, DataSet.ReadXml): one Settings
''' row and one table per list. Every GET_ list hands out the same item objects on each call, so
''' the search form's combos can select an item by the object itself.
''' </summary>
Public Class AppData

    Public Enum SearchDataSource
        MainServer
        LongTermServer
        ArchiveFile
    End Enum

#Region "SETTINGS"
    ''' <summary>
    ''' The DataSet read from the data file, kept for the main window's DataSet menu.
    ''' </summary>
    Public m_DATASET As New DataSet

    Public m_szCenterName As String
    Public m_szDefaultState As String
    Public DataSource As SearchDataSource
    Public MaxSearchDays As Integer
    Public m_bTicketResponseSearching As Boolean
    Public CommentsTabVisible As Boolean
    Public ServerUsername As String
    Public m_szUserIngroup As String
    Public IsWebUser As Boolean
    Public ForceOperator As Boolean
    Public m_bMemberAccess_FULL As Boolean
    Public m_nTicketLength As Integer
    Public m_szLongTermServerDatabase As String
    Public m_nLongTermRetentionDays As Integer
    Public GetLimitLTSearchForNewtin As Boolean

    ''' <summary>
    ''' Nothing unless the data source is an archive file.
    ''' </summary>
    Public ArchiveFile As CArchiveFile = Nothing
#End Region 'SETTINGS

#Region "LISTS"
    ''' <summary>
    ''' The member IDs (Integer) of the user's members. Empty when the user is not limited to some
    ''' members.
    ''' </summary>
    Public m_USER_MEMBERS As New ArrayList
    ''' <summary>
    ''' The long-term server's databases, each named m_szLongTermServerDatabase & "_" & year.
    ''' </summary>
    Public m_LTS_DATABASES As ArrayList
    Public m_RESPONSE_TYPES As New ArrayList
    ''' <summary>
    ''' Each response type of m_RESPONSE_TYPES under its abbreviation.
    ''' </summary>
    Public m_RESPONSE_TYPES_HASH As New Hashtable
    Public m_SearchWindowColumnOrder As New CColumnOrder

    Private m_TICKET_TYPES As ArrayList
    Private m_TICKET_LOOKUPS As ArrayList
    Private m_TICKET_PRIORITIES As ArrayList
    Private m_TICKET_CATEGORIES As ArrayList
    Private m_USER_CHANNELS As ArrayList
    Private m_USER_OPERATORS As ArrayList
    Private m_MEMBER_CODES As New ArrayList
    Private m_COUNTIES As New ArrayList
    Private m_CALLER_TYPES As ArrayList
    Private m_TICKET_COLUMNS As New ArrayList
#End Region 'LISTS

    ''' <summary>
    ''' Reads the data file. The archive file that the settings name is read too when the data
    ''' source is an archive file; its path is relative to the data file.
    ''' </summary>
    Public Sub New(ByVal szDataFile As String)
        m_DATASET.ReadXml(szDataFile)

        Dim SETTINGS As DataRow = m_DATASET.Tables("Settings").Rows(0)
        m_szCenterName = SETTINGS("CenterName")
        m_szDefaultState = SETTINGS("DefaultState")
        DataSource = [Enum].Parse(GetType(SearchDataSource), SETTINGS("DataSource"))
        MaxSearchDays = SETTINGS("MaxSearchDays")
        m_bTicketResponseSearching = SETTINGS("TicketResponseSearching")
        CommentsTabVisible = SETTINGS("CommentsTabVisible")
        ServerUsername = SETTINGS("ServerUsername")
        m_szUserIngroup = SETTINGS("UserIngroup")
        IsWebUser = SETTINGS("IsWebUser")
        ForceOperator = SETTINGS("ForceOperator")
        m_bMemberAccess_FULL = SETTINGS("MemberAccessFull")
        m_nTicketLength = SETTINGS("TicketLength")
        m_szLongTermServerDatabase = SETTINGS("LongTermServerDatabase")
        m_nLongTermRetentionDays = SETTINGS("LongTermRetentionDays")
        GetLimitLTSearchForNewtin = SETTINGS("LimitLTSearchForNewtin")
        If DataSource = SearchDataSource.ArchiveFile Then
            ArchiveFile = New CArchiveFile(IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetFullPath(szDataFile)), SETTINGS("ArchiveFile")))
        End If

        m_TICKET_TYPES = LOAD_CODES(Of CTicketType)("TicketType")
        m_TICKET_PRIORITIES = LOAD_CODES(Of CTicketPriority)("TicketPriority")
        m_TICKET_CATEGORIES = LOAD_CODES(Of CTicketCategory)("TicketCategory")
        m_CALLER_TYPES = LOAD_CODES(Of CCallerType)("CallerType")
        m_TICKET_LOOKUPS = LOAD_NAMES("Lookup")
        m_USER_CHANNELS = LOAD_NAMES("Channel")
        m_USER_OPERATORS = LOAD_NAMES("Operator")
        m_LTS_DATABASES = LOAD_NAMES("LtsDatabase")

        For Each row As DataRow In GET_ROWS("MemberCode")
            m_MEMBER_CODES.Add(New CMemberCode(row("Code"), row("MemberID")))
        Next
        For Each row As DataRow In GET_ROWS("UserMember")
            m_USER_MEMBERS.Add(CInt(row("MemberID")))
        Next
        For Each row As DataRow In GET_ROWS("ResponseType")
            Dim RESPONSE As New CResponseType(row("Abbrev"), row("Description"))
            m_RESPONSE_TYPES.Add(RESPONSE)
            m_RESPONSE_TYPES_HASH(RESPONSE.m_szAbbrev) = RESPONSE
        Next
        For Each row As DataRow In GET_ROWS("County")
            m_COUNTIES.Add(New CCounty(row("Name")))
        Next
        For Each row As DataRow In GET_ROWS("TicketColumn")
            m_TICKET_COLUMNS.Add(New CTicketColumn(row("Name"), row("Caption"), row("Default")))
        Next
    End Sub

    ''' <summary>
    ''' A list that the data file leaves out has no rows.
    ''' </summary>
    Private Function GET_ROWS(ByVal szTable As String) As DataRowCollection
        If Not m_DATASET.Tables.Contains(szTable) Then
            Return New DataTable().Rows
        End If
        Return m_DATASET.Tables(szTable).Rows
    End Function

    Private Function LOAD_CODES(Of T As {CCodeItem, New})(ByVal szTable As String) As ArrayList
        Dim list As New ArrayList
        For Each row As DataRow In GET_ROWS(szTable)
            Dim item As New T
            item.m_szCode = row("Code")
            list.Add(item)
        Next
        Return list
    End Function

    Private Function LOAD_NAMES(ByVal szTable As String) As ArrayList
        Dim list As New ArrayList
        For Each row As DataRow In GET_ROWS(szTable)
            list.Add(row("Name"))
        Next
        Return list
    End Function

    ''' <summary>
    ''' Responses are searched only on the main server, and only where the center searches them.
    ''' </summary>
    Public ReadOnly Property TicketResponseSearchingEnabled() As Boolean
        Get
            Return m_bTicketResponseSearching AndAlso DataSource = SearchDataSource.MainServer
        End Get
    End Property

#Region "GET LISTS"
    Public Function GET_TICKET_TYPES() As ArrayList
        Return m_TICKET_TYPES
    End Function

    Public Function GET_TICKET_LOOKUPS() As ArrayList
        Return m_TICKET_LOOKUPS
    End Function

    Public Function GET_TICKET_PRIORITIES() As ArrayList
        Return m_TICKET_PRIORITIES
    End Function

    Public Function GET_TICKET_CATEGORIES() As ArrayList
        Return m_TICKET_CATEGORIES
    End Function

    ''' <summary>
    ''' A copy, since the search form adds to and sorts what it gets.
    ''' </summary>
    Public Function GET_USER_CHANNELS() As ArrayList
        Return New ArrayList(m_USER_CHANNELS)
    End Function

    Public Function GET_USER_OPERATORS() As ArrayList
        Return m_USER_OPERATORS
    End Function

    Public Function GET_MEMBER_CODES_ARRAY() As ArrayList
        Return m_MEMBER_CODES
    End Function

    Public Function GET_COUNTIES() As ArrayList
        Return m_COUNTIES
    End Function

    Public Function GET_CALLER_TYPES() As ArrayList
        Return m_CALLER_TYPES
    End Function

    Public Function GET_TICKET_COLUMNS() As ArrayList
        Return m_TICKET_COLUMNS
    End Function
#End Region 'GET LISTS

#Region "LOOK-UPS"
    ''' <summary>
    ''' The county of GET_COUNTIES with this name in any case, else Nothing.
    ''' </summary>
    Public Function GET_COUNTY(ByVal szCounty As String) As CCounty
        For Each County As CCounty In m_COUNTIES
            If String.Compare(County.m_szCOUNTY, szCounty, True) = 0 Then
                Return County
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' True for a known member code. With bUserMembersOnly, a code outside a non-empty
    ''' m_USER_MEMBERS does not count.
    ''' </summary>
    Public Function HAVE_MEMBER(ByVal szMemberCode As String, ByVal bUserMembersOnly As Boolean) As Boolean
        For Each MemberCode As CMemberCode In m_MEMBER_CODES
            If MemberCode.m_szMemberCode = szMemberCode Then
                Return Not bUserMembersOnly OrElse m_USER_MEMBERS.Count = 0 OrElse m_USER_MEMBERS.Contains(MemberCode.m_nMemberID)
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' True when the data file lists an index of the database on this table and column.
    ''' </summary>
    Public Function HAVE_DB_INDEX(ByVal szTable As String, ByVal szColumn As String) As Boolean
        For Each row As DataRow In GET_ROWS("DbIndex")
            If String.Compare(row("Table"), szTable, True) = 0 AndAlso String.Compare(row("Column"), szColumn, True) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function HAVE_LTS_DATABASE_YEAR(ByVal szYear As String) As Boolean
        Return m_LTS_DATABASES.Contains(m_szLongTermServerDatabase & "_" & szYear)
    End Function
#End Region 'LOOK-UPS

End Class

''' <summary>
''' The output columns that the search window saved last, as "a,b,c".
''' </summary>
Public Class CColumnOrder
    Private m_COLUMNS As ArrayList = Nothing

    ''' <summary>
    ''' False until a column list is set.
    ''' </summary>
    Public Function HaveData() As Boolean
        Return m_COLUMNS IsNot Nothing
    End Function

    Public Function HaveColumn(ByVal szColumnName As String) As Boolean
        Return HaveData() AndAlso m_COLUMNS.Contains(szColumnName)
    End Function

    Public Sub SetColumnList(ByVal szColumnList As String)
        m_COLUMNS = New ArrayList(szColumnList.Split(","c))
    End Sub
End Class

''' <summary>
''' The archive file of tickets (XML, a Ticket element each) that an archive search reads: the
''' earliest and latest dates of its tickets.
''' </summary>
Public Class CArchiveFile
    Public Min_CompletedDate As Date
    Public Max_CompletedDate As Date
    Public Min_WorkDate As Date
    Public Max_WorkDate As Date

    Public Sub New(ByVal szArchiveFile As String)
        Dim TICKETS As New DataTable("Ticket")
        TICKETS.Columns.Add("completed_date", GetType(Date))
        TICKETS.Columns.Add("work_date", GetType(Date))
        Dim ds As New DataSet
        ds.Tables.Add(TICKETS)
        ds.ReadXml(szArchiveFile)

        Min_CompletedDate = TICKETS.Compute("Min(completed_date)", "")
        Max_CompletedDate = TICKETS.Compute("Max(completed_date)", "")
        Min_WorkDate = TICKETS.Compute("Min(work_date)", "")
        Max_WorkDate = TICKETS.Compute("Max(work_date)", "")
    End Sub
End Class

#Region "ITEM CLASSES"
''' <summary>
''' A code from one of the data file's lists. The combos show the code, and the search criteria
''' keep the combo's text.
''' </summary>
Public MustInherit Class CCodeItem
    Public m_szCode As String

    Public Overrides Function ToString() As String
        Return m_szCode
    End Function
End Class

Public Class CTicketType : Inherits CCodeItem
End Class

Public Class CTicketPriority : Inherits CCodeItem
End Class

Public Class CTicketCategory : Inherits CCodeItem
End Class

Public Class CCallerType : Inherits CCodeItem
End Class

Public Class CMemberCode
    Public m_szMemberCode As String
    Public m_nMemberID As Integer

    Public Sub New(ByVal szMemberCode As String, ByVal nMemberID As Integer)
        m_szMemberCode = szMemberCode
        m_nMemberID = nMemberID
    End Sub

    Public Overrides Function ToString() As String
        Return m_szMemberCode
    End Function
End Class

Public Class CResponseType
    Public m_szAbbrev As String
    Private m_szDescription As String

    Public Sub New(ByVal szAbbrev As String, ByVal szDescription As String)
        m_szAbbrev = szAbbrev
        m_szDescription = szDescription
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("{0} - {1}", m_szAbbrev, m_szDescription)
    End Function
End Class

Public Class CCounty
    Public m_szCOUNTY As String

    Public Sub New(ByVal szCounty As String)
        m_szCOUNTY = szCounty
    End Sub

    Public Overrides Function ToString() As String
        Return m_szCOUNTY
    End Function
End Class

''' <summary>
''' An output column of the ticket search: the column's name in the database and the caption that
''' the lists show.
''' </summary>
Public Class CTicketColumn
    Public ColumnName As String
    Private m_szCaption As String
    Private m_bDefault As Boolean

    Public Sub New(ByVal szColumnName As String, ByVal szCaption As String, ByVal bDefault As Boolean)
        ColumnName = szColumnName
        m_szCaption = szCaption
        m_bDefault = bDefault
    End Sub

    ''' <summary>
    ''' True for a column that a search shows unless the user chooses otherwise.
    ''' </summary>
    Public Function IsDefault() As Boolean
        Return m_bDefault
    End Function

    Public Overrides Function ToString() As String
        Return m_szCaption
    End Function
End Class
#End Region 'ITEM CLASSES
