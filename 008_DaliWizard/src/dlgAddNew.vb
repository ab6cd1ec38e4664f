''' <summary>
''' A dialog for choosing a device type and an address. Prime fills the address choices from strings
''' supplied by the caller, and Load adds a fixed list of device types. Both buttons only hide the
''' form, so the caller reads DeviceType and Address afterwards.
''' </summary>
Public Class dlgAddNew
    Public ReadOnly Property DeviceType() As Integer
        Get
            ' The ID is the device code paired with the item's label in the Load handler.
            Dim item As ListItem = CType(cbDeviceType.SelectedItem, ListItem)
            Return item.ID
        End Get
    End Property

    Public ReadOnly Property Address() As Byte
        Get
            ' This reads the typed text, not only a listed item. Non-numeric text makes Parse
            ' throw, and values outside 0–255, such as 300, make the Byte conversion throw.
            Dim b As Integer = Integer.Parse(cbAddress.Text)
            Return CType(b, Byte)
        End Get
    End Property

    Public Sub Prime(ByVal list As ArrayList)
        Dim str As String
        cbAddress.Items.Clear()
        ' Each element of the list must be a String.
        For Each str In list
            cbAddress.Items.Add(str)
        Next
        ' If the list is empty, nothing is selected, and Address parses whatever text is in the
        ' box.
        If cbAddress.Items.Count > 0 Then
            cbAddress.SelectedIndex = 0
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub dlgAddNew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        cbDeviceType.Items.Add(New ListItem("Switch (DCDAL31M2PB)", RenleLio.DeviceCode.DALI_CYVETIA_SWITCH))
        cbDeviceType.Items.Add(New ListItem("Sensor (DCDAL31MOD)", RenleLio.DeviceCode.DALI_CYVETIA_PIR))
        cbDeviceType.Items.Add(New ListItem("Sensor (DCDALMS360)", RenleLio.DeviceCode.DALI_CYVETIA_SENSOR))
        cbDeviceType.Items.Add(New ListItem("PE (DCDAL31MPE)", RenleLio.DeviceCode.DALI_CYVETIA_PE))
        cbDeviceType.Items.Add(New ListItem("IO Device (DCDALIO-0402)", RenleLio.DeviceCode.DALI_DC0402_VIRTUAL))
        ' Selecting the first type means DeviceType has an item to read even if the user never
        ' picks one.
        cbDeviceType.SelectedIndex = 0
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Me.Hide()
    End Sub
End Class
