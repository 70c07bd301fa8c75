''' <summary>
''' The publishing and text options of the Options tab (frmMain grp_Options_ScoopFonts, reached as
''' GetExportService): the post and login addresses and CMS type used when an article is sent, the
''' agent mode, the text clean-up switches and limits WebCacheManager reads, two export folders and
''' the font samples. The publishing part is enabled only when the form allows export
''' (frmMain.OnFormLoad, MainWindowHelper.MatchesKnownValue).
''' </summary>
Public Class ScoopFontsOptionsPanel
    Inherits UserControl

    Private _mainForm As frmMain

    Friend PostUrlBox, LoginUrlBox, CmsTypeBox, DirectTextBox, FirstPathBox, SecondPathBox As TextBox
    Friend AgentModeBox As ComboBox
    Friend SingleSpaceCheck, HighlightCheck As CheckBox
    Friend MaxLengthBox As NumericUpDown
    Friend NormalSample, BoldSample, ItalicSample As Label
    ''' <summary>Switches and limits kept with the form's settings under their control names.</summary>
    Friend SearchIndexedCheck, AppendNewCheck As CheckBox
    Friend ThresholdBox As NumericUpDown
    Friend MaxResultSearchIndexedBox, MaxAppendThresholdBox, NewBaseThresholdBox As TextBox
    Private _publishing As GroupBox

    Public Sub New()
        Dim layout As New FlowLayoutPanel()
        layout.Dock = DockStyle.Fill
        layout.AutoScroll = True
        _publishing = New GroupBox()
        _publishing.Text = "Publishing"
        _publishing.Size = New Size(420, 130)
        Dim publishing As New FlowLayoutPanel()
        publishing.Dock = DockStyle.Fill
        PostUrlBox = Box("PostUrl", 380) : LoginUrlBox = Box("LoginUrl", 380)
        CmsTypeBox = Box("CmsType", 120) : DirectTextBox = Box("DirectText", 240)
        publishing.Controls.AddRange(New Control() {PostUrlBox, LoginUrlBox, CmsTypeBox, DirectTextBox})
        _publishing.Controls.Add(publishing)
        AgentModeBox = New ComboBox()
        AgentModeBox.Name = "AgentMode"
        SingleSpaceCheck = Check("SingleSpace", "Single spaces") : HighlightCheck = Check("Highlight", "Highlight selection")
        SearchIndexedCheck = Check("SearchIndexed", "Search indexed")
        AppendNewCheck = Check("AppendNew", "Append new")
        MaxLengthBox = Number("MaxLength", 100000, 5000)
        ThresholdBox = Number("Threshold", 100000, 1500)
        MaxResultSearchIndexedBox = Box("MaxResultSearchIndexed", 60)
        MaxAppendThresholdBox = Box("MaxAppendThreshold", 60)
        NewBaseThresholdBox = Box("NewBaseThreshold", 60)
        FirstPathBox = Box("FirstPath", 300) : SecondPathBox = Box("SecondPath", 300)
        NormalSample = Sample("Normal") : BoldSample = Sample("Bold") : ItalicSample = Sample("Italic")
        layout.Controls.AddRange(New Control() {_publishing, AgentModeBox, SingleSpaceCheck, HighlightCheck, SearchIndexedCheck, AppendNewCheck, MaxLengthBox, ThresholdBox, MaxResultSearchIndexedBox, MaxAppendThresholdBox, NewBaseThresholdBox, FirstPathBox, SecondPathBox, NormalSample, BoldSample, ItalicSample})
        Controls.Add(layout)
        Height = 320
    End Sub

    Private Shared Function Box(ByVal name As String, ByVal width As Integer) As TextBox
        Dim result As New TextBox()
        result.Name = name
        result.Width = width
        Return result
    End Function

    Private Shared Function Check(ByVal name As String, ByVal caption As String) As CheckBox
        Dim result As New CheckBox()
        result.Name = name
        result.Text = caption
        result.AutoSize = True
        Return result
    End Function

    Private Shared Function Number(ByVal name As String, ByVal maximum As Integer, ByVal value As Integer) As NumericUpDown
        Dim result As New NumericUpDown()
        result.Name = name
        result.Maximum = maximum
        result.Value = value
        Return result
    End Function

    Private Shared Function Sample(ByVal caption As String) As Label
        Dim result As New Label()
        result.Text = caption
        result.AutoSize = True
        Return result
    End Function

    Friend Sub InitExport(ByVal frm As frmMain)
        _mainForm = frm
    End Sub

    Friend Function GetAgentModeBox() As ComboBox
        Return AgentModeBox
    End Function

    Friend Function GetSingleSpaceCheck() As CheckBox
        Return SingleSpaceCheck
    End Function

    Friend Function GetHighlightCheck() As CheckBox
        Return HighlightCheck
    End Function

    Friend Function GetMaxLengthBox() As NumericUpDown
        Return MaxLengthBox
    End Function

    ''' <summary>Allows or blocks the publishing options.</summary>
    Friend Sub SetEnabled(ByVal allowed As Boolean)
        _publishing.Enabled = allowed
    End Sub

End Class
