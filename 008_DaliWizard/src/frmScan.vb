''' <summary>
''' Scan options dialog: callers set and read its choices through properties, and the check-change
''' handlers keep the controls from holding combinations that exclude each other. Fast scan and the
''' group display exclude each other; each handler clears or redirects the other's choice. The
''' ScanEnhanced setter switches between enhanced limits (no group display, end address 20, extra
''' checkboxes shown) and normal limits (group display allowed, end address 63). DisplayStyle
''' encodes the three display options as 0, 1 and 2.
''' </summary>
Public Class frmScan

    Private Sub chkFastscan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFastscan.CheckedChanged
        ' Turning fast scan on while the group display is chosen moves the display to device type.
        If chkFastscan.Checked AndAlso optGroup.Checked Then
            optDeviceType.Checked = True
        End If
        ' Group display can be chosen only when fast scan is off and the scan is not enhanced.
        optGroup.Enabled = Not chkFastscan.Checked AndAlso Not m_Enhanced
    End Sub
    Private Sub optScanAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optScanAll.CheckedChanged
        If optScanAll.Checked Then
            ' A full scan covers addresses 0 through 63.
            nudStartAddress.Value = 0
            nudEndAddress.Value = 63
        End If
    End Sub
    Private Sub optScanRange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optScanRange.CheckedChanged
        ' The address boxes can be edited only while the range option is chosen.
        nudStartAddress.Enabled = optScanRange.Checked
        nudEndAddress.Enabled = optScanRange.Checked
    End Sub
    Private Sub optGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGroup.CheckedChanged
        'when choosing groups, fast scan is not possible.    
        If optGroup.Checked AndAlso chkFastscan.Checked Then
            ' Unchecking raises chkFastscan_CheckedChanged, which then recomputes
            ' optGroup.Enabled.
            chkFastscan.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Starts as True, so a new form has enhanced behaviour until ScanEnhanced is set.
    ''' </summary>
    Private m_Enhanced As Boolean = True
    Public Property ScanEnhanced() As Boolean
        Get
            Return m_Enhanced
        End Get
        Set(ByVal value As Boolean)
            m_Enhanced = value
            ' Setting this also overwrites the end address, so set it before any custom range.
            If m_Enhanced Then
                'Set some constraints 
                optGroup.Enabled = False  'Groups not possible
                nudEndAddress.Value = 20 'max addr >20
                nudEndAddress.Refresh()
                chkSerialNum.Enabled = True 'serial num possible
                chkShowGroups.Visible = True
                chkExtendedVersion.Visible = True
            Else
                'Set constraints for normal
                optGroup.Enabled = True  'Groups possible
                nudEndAddress.Value = 63 'max 63 addresses
                chkSerialNum.Enabled = True
                chkShowGroups.Visible = False
                chkExtendedVersion.Visible = False
            End If
        End Set
    End Property
    Public Property ClearList() As Boolean
        Get
            Return chkClearView.Checked
        End Get
        Set(ByVal value As Boolean)
            chkClearView.Checked = value
        End Set
    End Property
    Public Property ShowGroups() As Boolean
        Get
            Return chkShowGroups.Checked
        End Get
        Set(ByVal value As Boolean)
            chkShowGroups.Checked = value
        End Set
    End Property
    Public ReadOnly Property ExtendedVersion() As Boolean
        Get
            Return chkExtendedVersion.Checked
        End Get
    End Property
    Public Property DisplayStyle() As Integer
        Get
            ' If neither none nor device type is checked, the getter reports 2, the group display.
            If optNone.Checked Then Return 0
            If optDeviceType.Checked Then Return 1
            Return 2
        End Get
        Set(ByVal value As Integer)
            ' Values other than 0, 1 or 2 leave the options unchanged.
            Select Case value
                Case 0
                    optNone.Checked = True
                Case 1
                    optDeviceType.Checked = True
                Case 2
                    optGroup.Checked = True
            End Select
        End Set
    End Property

    Private Sub frmScan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The default of m_Enhanced is set where it is declared, so a value set through
        ' ScanEnhanced before the form is shown is kept here.
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click

    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click

    End Sub
End Class
