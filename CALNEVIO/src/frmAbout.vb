Namespace CALNEVIO
Partial Friend Class frmAbout
    Inherits System.Windows.Forms.Form

    '*******************************************************
    'Form     : frmAbout

    'Descrip: This form displays the program and copyright information

    '*******************************************************
    Const MODULE_NAME As String = "About"
    Const CMD_CLOSE As Integer = 0
    Const CMD_HELP As Integer = 1
    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        Dim Index As Integer = cmdAction.GetIndex(eventSender)
        Select Case Index
            Case CMD_CLOSE
                Me.Close()
            Case CMD_HELP
        End Select
    End Sub

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' This must run after InitializeComponent, because the links take their lengths from the
        ' label texts.
        InitializeLinks()

        'Set control defaults - some properties cannot be set from the IDE using the language resource file
        cmdAction(0).Visible = True

        ' Only the first dialog to open seeds the shared screen font, and later ones leave it
        ' unchanged.
        If g_ScreenFont.TheFontName = String.Empty Then
            g_ScreenFont.TheFontName = cmdAction(0).Font.Name
            ' The parse succeeds only for whole point sizes, and the designer font is 8 points.
            g_ScreenFont.TheFontSize = Integer.Parse(cmdAction(0).Font.SizeInPoints.ToString)
            g_ScreenFont.TheFontCharSet = cmdAction(0).Font.GdiCharSet
        End If

        'Set the date from the assembly info
        Dim sat As Date = GetBuildDate()

        lblMainJMSapp.Text = GetSoftwareTitle()

        'Need to translate individual strings because the ivDictTranslate was designed to substitute the { } to elements, but the copyright includes { }
        lblCopyright.Text = String.Format("{0} 1989-{1}", ivDictTranslate("Copyright"), sat.Year())
        lblCompileDate.Text = String.Format("{0} {1}", ivDictTranslate("Build date"), sat.ToString("yyyy-MM-dd"))
        BuildNumberTextBox.Text = String.Format("{0} {1}", ivDictTranslate("Build number"), GetBuildNumber())

    End Sub

    Private Sub InitializeLinks()

        Dim CALNEVIODotOrg As New LinkLabel.Link

        ' The link spans the whole label text, so a change to the text needs a new length here.
        CALNEVIODotOrg.Length = CALNEVIODotOrgLink.Text.Length
        CALNEVIODotOrg.Start = 0
        CALNEVIODotOrg.LinkData = "http://www.amr-software.example"

        CALNEVIODotOrgLink.Links.Add(CALNEVIODotOrg)

        Dim WHOLinkLink As New LinkLabel.Link

        WHOLinkLink.Length = WHOLink.Text.Length
        WHOLinkLink.Start = 0
        WHOLinkLink.LinkData = "http://www.who.int/drugresistance/whonetsoftware/"

        WHOLink.Links.Add(WHOLinkLink)

        Dim DorrotroEmail As New LinkLabel.Link
        DorrotroEmail.Length = DrDorrotroEmail.Text.Length
        DorrotroEmail.Start = 0
        DorrotroEmail.LinkData = "mailto:jdoe@lab.example"

        DrDorrotroEmail.Links.Add(DorrotroEmail)

        Dim JalvetraEmail As New LinkLabel.Link
        JalvetraEmail.Length = DrJalvetraEmail.Text.Length
        JalvetraEmail.Start = 0
        JalvetraEmail.LinkData = "mailto:rroe@amr-software.example"

        DrJalvetraEmail.Links.Add(JalvetraEmail)

        Dim HelpEmailLink As New LinkLabel.Link
        HelpEmailLink.Length = HelpEmail.Text.Length
        HelpEmailLink.Start = 0
        HelpEmailLink.LinkData = "mailto:help@amr-software.example"

        HelpEmail.Links.Add(HelpEmailLink)

    End Sub

    Private Sub Link_Clicked(ByVal s As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpEmail.LinkClicked, _
DrDorrotroEmail.LinkClicked, CALNEVIODotOrgLink.LinkClicked, _
DrJalvetraEmail.LinkClicked, WHOLink.LinkClicked
        e.Link.Visited = True
        Dim target As String = e.Link.LinkData.ToString()
        ' The shell opens the http or mailto target in the default browser or mail client.
        System.Diagnostics.Process.Start(target)
    End Sub

    ''' <summary>
    ''' Derives the date from the version numbers. The result is a real date only when build counts
    ''' days from 2000-01-01 and revision counts seconds since midnight halved.
    ''' </summary>
    Private Shared Function GetBuildDate() As Date
        'The assembly version is defined as major . minor . build . revision
        Dim build As Integer = Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
        ' Example: build 6000 and revision 21600 give 2016-06-05 plus 43200 seconds, which is
        ' 12:00:00.
        Dim revision As Integer = Reflection.Assembly.GetExecutingAssembly.GetName.Version.Revision * 2 'Revision compiles in 2 second increments
        Dim tempDate As Date
        tempDate = New Date(2000, 1, 1) 'Base date
        tempDate = tempDate.AddDays(build) 'Add build [days]
        GetBuildDate = tempDate.AddSeconds(revision) 'Add revision [seconds]
    End Function

    Private Shared Function GetBuildNumber() As String

        GetBuildNumber = Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

    End Function
End Class
End Namespace
