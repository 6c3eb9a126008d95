Public Class frmScanning
    ''' <summary>
    ''' Set by frmMain_Load before any scan; each scan is a new dialog, so the reference is shared.
    ''' </summary>
    Public Shared objFrmMain As frmMain
    Friend blnStop As Boolean

    ''' <summary>
    ''' Scans each checked category on this dialog's own thread, marks it "Completed", and closes.
    ''' </summary>
    Private Sub frmScanning_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        objFrmMain.livScanReg.Items.Clear()
        ScanReg.SkipKeys.AddRange(ScanReg.ReadSkipKeys())
        Dim nodeRoot As DevExpress.XtraTreeList.Nodes.TreeListNode = objFrmMain.TreeList1.Nodes.Item(0)
        Dim lstChecked As List(Of DevExpress.XtraTreeList.Nodes.TreeListNode) = nodeRoot.Nodes.FindAll(Function(n) CType(n.GetValue("Checked"), CheckState) <> CheckState.Unchecked)
        pbScan.Maximum = lstChecked.Count
        For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In lstChecked
            lblCategory.Text = node.GetValue("Options")
            ScanReg.ScanCategory(nodeRoot.Nodes.IndexOf(node), Me)
            If blnStop Then Exit For
            node.Tag = "Completed"
            pbScan.Value += 1
        Next
        Close()
    End Sub

    Friend Sub ShowReading(ByVal strKey As String)
        lblKey.Text = strKey
        Application.DoEvents()
    End Sub

    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click
        blnStop = True
    End Sub
End Class
