' Declares part of a Windows Forms search dialog: public references to shared application data, a
' ticket search-criteria object and the main form, a few private state flags, the help-text
' builder, disposal, and the designer's control fields. Nothing here runs a search; it holds state
' and fills the Help tab. SET_HELP_TEXT reads m_nMaxSearchDays when it is called, so the day limit
' it shows is whatever that field holds at that moment.
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.Mail
Imports System.Net.Mail
Imports System.Math

Partial Public Class FormSearch
    Inherits System.Windows.Forms.Form

#Region "STARTUP"

    ''' <summary>
    ''' Public and Nothing by default, so it holds a value only once some code assigns it.
    ''' </summary>
    Public m_AppData As AppData = Nothing

    ''' <summary>
    ''' Both start as Nothing and are public, so code outside this class can read or replace them at
    ''' any time.
    ''' </summary>
    Public m_SearchCriteria As TicketSearchCriteria = Nothing
    Public m_Form1 As Form1 = Nothing

    Private m_bTicketNumberClearDates As Boolean = True

    Private m_bInitialActivation As Boolean = True
    ''' <summary>
    ''' Starts at 0, and the help text embeds it as it is; unless it is set before SET_HELP_TEXT
    ''' runs, the Help tab states a limit of 0 days.
    ''' </summary>
    Private m_nMaxSearchDays As Integer = 0
#End Region 'STARTUP

#Region "TICKET TYPE FIELDS"

    ''' <summary>
    ''' The count starts at 0 and the point starts at the origin; neither is changed by any code
    ''' here.
    ''' </summary>
    Private m_nCheckBoxesVisible As Integer = 0
    Private m_ptCheckBoxPosition As Point = New Point(0, 0)

#End Region 'TICKET TYPE FIELDS

#Region "MEMBERS"
    Private m_bDropListCountyCombo As Boolean = True
#End Region 'MEMBERS

#Region "HELP"
    ''' <summary>
    ''' Fills the Help tab, which only UTAH keeps.
    ''' </summary>
    Private Sub SET_HELP_TEXT()
        ' String.Join puts each of the nine sentences on its own line, with no trailing newline.
        ' The third sentence is formatted when the method is called, so if m_nMaxSearchDays were
        ' 30 the text would read "at most 30 days". Calling the method again rebuilds the whole
        ' text and replaces the earlier text.
        Me.RichTextBox_HELP.Text = String.Join(ControlChars.NewLine, New String() { _
            "A search needs a Ticket number, or a Completed and/or Work Date range.", _
            "A range of more than one day needs at least one more search criteria.", _
            String.Format("On the main server a range may span at most {0} days.", m_nMaxSearchDays), _
            "A short Ticket number is padded with zeros to the center's length, after its leading letter (A if none).", _
            "* and % are wildcards: a Ticket number holding either is searched as typed.", _
            "Each check box has three states: checked finds tickets with the flag, clear finds tickets without it, grey finds either.", _
            "The Output Columns tab selects the columns to display; Ticket Number and Revision always come first.", _
            "SEARCH lists the tickets found; COUNT gives only their number.", _
            "Reset Form sets every field back to its default value."})
    End Sub
#End Region 'HELP

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer adds no components, and AndAlso skips the
        ' call in that case; it is also skipped when disposing is False, as during finalization.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base Form disposes its own resources whatever the branch above did.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning another control to one
    ''' of these fields moves those handlers onto it.
    ''' </summary>
    Friend WithEvents Panel_TOP As System.Windows.Forms.Panel
    Friend WithEvents Panel_BOTTOM As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents txtMember As System.Windows.Forms.TextBox
    Friend WithEvents txtTicketPriority As System.Windows.Forms.TextBox
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents ComboBox_Member As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox_WorkDate As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker_WorkDate_TO As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker_WorkDate_FROM As System.Windows.Forms.DateTimePicker
    Friend WithEvents CheckBox_Completed As System.Windows.Forms.CheckBox
    Friend WithEvents txtTicket As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Operator As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Channel As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_TicketCategory As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_TicketPriority As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtCompanyAddress As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSelectMembers As System.Windows.Forms.Button
    Friend WithEvents LabelMember As System.Windows.Forms.Label
    Friend WithEvents Label_BestTime As System.Windows.Forms.Label
    Friend WithEvents txtBestTime As System.Windows.Forms.TextBox
    Friend WithEvents Label_Depth As System.Windows.Forms.Label
    Friend WithEvents ComboBoxDepth7ft As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxPreMarked As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMeet_VUPS As System.Windows.Forms.CheckBox
    Friend WithEvents LabelContact As System.Windows.Forms.Label
    Friend WithEvents txtContact As System.Windows.Forms.TextBox
    Friend WithEvents Label_Extent As System.Windows.Forms.Label
    Friend WithEvents txtExtent As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxPolygon As System.Windows.Forms.CheckBox
    Friend WithEvents LinkLabel_Columns_Check_Default As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel_Columns_Check_None As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel_Columns_Check_All As System.Windows.Forms.LinkLabel
    Friend WithEvents TabPage_COLUMNS As System.Windows.Forms.TabPage
    Friend WithEvents TabPage_SEARCH As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The four grid text boxes and their panel are declared in reverse order; only the designer's
    ''' layout code decides how they are positioned.
    ''' </summary>
    Friend WithEvents txtGrids4 As System.Windows.Forms.TextBox
    Friend WithEvents txtGrids3 As System.Windows.Forms.TextBox
    Friend WithEvents txtGrids2 As System.Windows.Forms.TextBox
    Friend WithEvents txtGrids1 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Panel_GRIDS As System.Windows.Forms.Panel

End Class
