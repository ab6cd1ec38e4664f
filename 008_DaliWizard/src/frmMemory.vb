''' <summary>
''' Shows memory-bank data as rows in a grouped list view and opens related documents on
''' double-click. AddItem fills the rows and keeps the values of the rows tagged Catalog and OEM in
''' the two fields. Double-clicking a Catalog row opens a PDF under C:\Datasheets. A Manufacturer or
''' OEM row opens a web address built from the OEM value once CheckWebsite has accepted it. Any
''' failure ends in a message box.
''' </summary>
Public Class frmMemory
    ''' <summary>
    ''' Both fields are set only by AddItem, and a later row with the same tag replaces the earlier
    ''' value.
    ''' </summary>
    Dim m_Catalog As String
    Dim m_OEM As String

    Private Sub frmMemoryBank_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Sub AddItem(ByVal Tag As String, ByVal Description As String, ByVal ValueText As String, ByVal GroupNum As Integer)
        Dim lvwItm As New ListViewItem(Description)
        lvwItm.Tag = Tag
        ' Groups.Item looks a group up by position, and a missing position throws. The catch then
        ' appends the group, so the lookup finds it when group numbers arrive in order from 0.
        Try
            lvwItm.Group = lvwMemory.Groups.Item(GroupNum)
        Catch
            Dim GroupName As String
            If GroupNum = 0 Then
                GroupName = "Advanced Data"
            Else
                ' Group 0 is "Advanced Data" and numbering is shifted by one: GroupNum 1 gives
                ' "Memory Bank 0", GroupNum 3 gives "Memory Bank 2".
                GroupName = "Memory Bank " & (GroupNum - 1).ToString
            End If
            lvwMemory.Groups.Add(GroupNum.ToString, GroupName)
            lvwItm.Group = lvwMemory.Groups.Item(GroupNum)
        End Try
        lvwItm.SubItems.Add(ValueText)
        lvwMemory.Items.Add(lvwItm)
        If Tag = "Catalog" Then m_Catalog = ValueText
        If Tag = "OEM" Then m_OEM = ValueText
    End Sub

    Private Sub lvwMemory_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwMemory.DoubleClick
        Dim FileName As String = String.Empty
        Try
            Dim Tag As String = lvwMemory.FocusedItem.Tag

            Select Case Tag
                Case "Catalog"
                    FileName = "C:\Datasheets\" & m_Catalog & ".pdf"
                    ' GetFullPath resolves ".." segments in the catalog text, so a name that
                    ' leaves the folder or lacks a .pdf extension is rejected. For example, "X"
                    ' gives C:\Datasheets\X.pdf.
                    Dim BaseFolder As String = System.IO.Path.GetFullPath("C:\Datasheets\")
                    Dim FullName As String = System.IO.Path.GetFullPath(FileName)
                    If Not FullName.StartsWith(BaseFolder, StringComparison.OrdinalIgnoreCase) OrElse _
                       Not String.Equals(System.IO.Path.GetExtension(FullName), ".pdf", StringComparison.OrdinalIgnoreCase) Then
                        Throw New ArgumentException(FileName)
                    End If
                    FileName = FullName
                Case "Manufacturer"
                    ' Both tags build the same address from the OEM value.
                    FileName = "http://www." & m_OEM & ".com/"
                    CheckWebsite(FileName)
                Case "OEM"
                    FileName = "http://www." & m_OEM & ".com/"
                    CheckWebsite(FileName)
                Case Else
                    Exit Sub
            End Select

            System.Diagnostics.Process.Start(FileName)

        Catch ex As Exception

            ' Validation exceptions also land here, and FileName holds whatever text was last
            ' assigned.
            Dim sMessage As String = "Unable to open " & FileName
            MessageBox.Show(sMessage, "Catalog Error")

        End Try

    End Sub

    Private Sub CheckWebsite(ByVal Address As String)
        Dim Target As Uri = Nothing
        If Not Uri.TryCreate(Address, UriKind.Absolute, Target) OrElse _
           Target.Scheme <> Uri.UriSchemeHttp OrElse _
           Not String.Equals(Target.Host, "www." & m_OEM & ".com", StringComparison.OrdinalIgnoreCase) OrElse _
           Target.PathAndQuery <> "/" OrElse Target.Fragment <> String.Empty OrElse Target.UserInfo <> String.Empty Then
            Throw New ArgumentException(Address)
        End If
    End Sub

    Private Sub lvwMemory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwMemory.SelectedIndexChanged

    End Sub
End Class
