''' <summary>
''' Asks for the address to clear: a short address 0 to 63, or All (255).
''' </summary>
Public Class frmAddress
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index 0 of the list holds "All", which this value stands for.
    ''' </summary>
    Private Const ALL_ADDRESSES As Byte = 255
    Friend WithEvents cboAddress As New ComboBox
    Friend WithEvents butOK As New Button
    Friend WithEvents butCancel As New Button

    Public Sub New()
        Dim lblAddress As New Label With {.Text = "Address to clear:", .Location = New Point(8, 12), .AutoSize = True}
        cboAddress.DropDownStyle = ComboBoxStyle.DropDownList
        cboAddress.SetBounds(112, 8, 96, 21)
        cboAddress.Items.Add("All")
        ' Items "00" to "63" follow "All", so a short address is its list index minus one.
        For i As Integer = 0 To 63
            cboAddress.Items.Add(i.ToString("00"))
        Next
        butOK.Text = "OK"
        butOK.DialogResult = DialogResult.OK
        butOK.SetBounds(8, 44, 80, 24)
        butCancel.Text = "Cancel"
        butCancel.DialogResult = DialogResult.Cancel
        butCancel.SetBounds(128, 44, 80, 24)
        Controls.AddRange(New Control() {lblAddress, cboAddress, butOK, butCancel})
        AcceptButton = butOK
        CancelButton = butCancel
        ClientSize = New Size(216, 78)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Clear Address"
        ' Starts the dialog on "All".
        Address = ALL_ADDRESSES
    End Sub

    ''' <summary>The address chosen; 255 for all addresses, as is any value above 63.</summary>
    Public Property Address() As Byte
        Get
            ' SelectedIndex is -1 when nothing is chosen, and 0 for "All"; both give 255. Index 5,
            ' for example, gives address 4.
            If cboAddress.SelectedIndex <= 0 Then Return ALL_ADDRESSES
            Return CByte(cboAddress.SelectedIndex - 1)
        End Get
        Set(ByVal Value As Byte)
            ' Value 10 selects index 11, which is item "10". Any value from 64 to 255 selects
            ' "All".
            If Value > 63 Then cboAddress.SelectedIndex = 0 Else cboAddress.SelectedIndex = Value + 1
        End Set
    End Property
End Class
