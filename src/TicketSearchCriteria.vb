''' <summary>
''' The criteria of a ticket search: what the search form loads, fills and checks. The session keeps
''' one, so the form opens again with the last search.
''' </summary>
Public Class TicketSearchCriteria

    ''' <summary>
    ''' The output columns (CTicketColumn) in order.
    ''' </summary>
    Public m_COLUMNS As New ArrayList
    Public m_COUNTY As CCounty = Nothing

    Public m_bCountRecordsOnly As Boolean
    Public m_bCompletedDate As Boolean
    Public m_bWorkDate As Boolean
    Public m_bLinkResponseToMember As Boolean
    Public m_dtCompletedDate_From As Date
    Public m_dtCompletedDate_To As Date
    Public m_dtWorkDate_From As Date
    Public m_dtWorkDate_To As Date
    Public m_nMaxRows As Integer
    ''' <summary>
    ''' 0 for any ticket, 1 for not verified, 2 for verified.
    ''' </summary>
    Public m_nVerified As Integer

    ''' <summary>
    ''' The job flags: 1 for tickets with the flag, -1 for those without it, 0 for either.
    ''' </summary>
    Public m_bit_Blasting As Integer
    Public m_bit_Boring As Integer
    Public m_bit_On_Going_Job As Integer
    Public m_bit_RR As Integer
    Public m_bit_Meet As Integer
    Public m_bit_Polygon As Integer
    Public m_bit_Premarked As Integer

    ''' <summary>
    ''' Every string criterion is a String field named m_sz; Clear sets each to "", never Nothing.
    ''' </summary>
    Public m_szTicket, m_szTicketType, m_szTicketPriority, m_szTicketCategory, m_szLookup As String
    Public m_szChannel, m_szOperator, m_szMember, m_szResponse, m_szUOB, m_szDepth7ft As String
    Public m_szDatabase, m_szGrids1, m_szGrids2, m_szGrids3, m_szGrids4 As String
    Public m_szPlace, m_szSubdivision, m_szAddress, m_szLot, m_szStreet, m_szCross1, m_szCross2 As String
    Public m_szCompany, m_szCompanyPhone, m_szCompanyAddress, m_szCaller, m_szCallerType As String
    Public m_szCallerPhone, m_szDoneFor, m_szWorkType, m_szLocation, m_szContact, m_szHeader As String
    Public m_szRemarks, m_szComments, m_szExtent, m_szBestTime As String

    Public Sub New(ByVal COLUMNS As ArrayList)
        Clear(COLUMNS)
    End Sub

    ''' <summary>
    ''' The defaults that the search form shows after Reset: today's completed tickets, at most 500,
    ''' in the default columns of COLUMNS.
    ''' </summary>
    Public Sub Clear(ByVal COLUMNS As ArrayList)
        For Each fi As Reflection.FieldInfo In GetType(TicketSearchCriteria).GetFields()
            If fi.Name.StartsWith("m_sz") Then
                fi.SetValue(Me, String.Empty)
            ElseIf fi.Name.StartsWith("m_bit_") Then
                fi.SetValue(Me, 0)
            End If
        Next
        m_COUNTY = Nothing
        m_nMaxRows = 500
        m_nVerified = 0
        m_bCompletedDate = True
        m_bWorkDate = False
        m_bLinkResponseToMember = False
        m_bCountRecordsOnly = False
        m_dtCompletedDate_From = Date.Today
        m_dtCompletedDate_To = Date.Today.AddDays(1).AddSeconds(-1)
        m_dtWorkDate_From = m_dtCompletedDate_From
        m_dtWorkDate_To = m_dtCompletedDate_To

        m_COLUMNS.Clear()
        For Each COLUMN As CTicketColumn In COLUMNS
            If COLUMN.IsDefault() Then
                m_COLUMNS.Add(COLUMN)
            End If
        Next
    End Sub

    Public Function ContainsColumn(ByVal COLUMN As CTicketColumn) As Boolean
        For Each c As CTicketColumn In m_COLUMNS
            If c.ColumnName = COLUMN.ColumnName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' True when a criterion besides the dates, the row limit, the database and the columns is
    ''' given: a string, a county, a verified state or a job flag.
    ''' </summary>
    Public Function HaveSearchCriteria() As Boolean
        For Each fi As Reflection.FieldInfo In GetType(TicketSearchCriteria).GetFields()
            If fi.Name.StartsWith("m_sz") AndAlso fi.Name <> "m_szDatabase" AndAlso fi.GetValue(Me).Length > 0 Then
                Return True
            ElseIf fi.Name.StartsWith("m_bit_") AndAlso fi.GetValue(Me) <> 0 Then
                Return True
            End If
        Next
        Return m_COUNTY IsNot Nothing OrElse m_nVerified > 0
    End Function

End Class
