' Stand-in for DevExpress.XtraTreeList, a commercial control library that no package registry
' serves here. Only the members that src/ uses: a tree control that keeps a value per column for
' each node and draws each visible node's state image (as GetStateImage picks it from
' StateImageList), its image from SelectImageList, its first column's text and the back colour
' that NodeCellStyle gives.
Imports System.ComponentModel
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Namespace Global.DevExpress.XtraTreeList

    Public Enum HitInfoType
        None
        Cell
        StateImage
    End Enum

    Public Class TreeListHitInfo
        Public Property HitInfoType As HitInfoType
        Public Property Node As TreeListNode
    End Class

    Public Class GetStateImageEventArgs
        Inherits EventArgs
        Public Property Node As TreeListNode
        Public Property NodeImageIndex As Integer
    End Class

    Public Class GetCustomNodeCellStyleEventArgs
        Inherits EventArgs
        Public Property Node As TreeListNode
        Public Property Appearance As New AppearanceObject
    End Class

    Public Class AppearanceOptions
        Public Property UseFont As Boolean
    End Class

    Public Class AppearanceObject
        Public Property Font As Font
        Public Property BackColor As Color = Color.White
        Public ReadOnly Options As New AppearanceOptions
    End Class

    Public Class TreeListAppearance
        Public ReadOnly HeaderPanel As New AppearanceObject, Row As New AppearanceObject, SelectedRow As New AppearanceObject
    End Class

    Public Class TreeListOptionsBehavior
        Public Property Editable As Boolean = True
    End Class

    Public Class TreeListOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
    End Class

    Public Class TreeListOptionsView
        Public Property ShowHorzLines As Boolean = True
        Public Property ShowRoot As Boolean = True
        Public Property ShowVertLines As Boolean = True
    End Class

    Public Class TreeList
        Inherits Control
        Implements ISupportInitialize

        Private Const RowHeight As Integer = 20
        Public Event GetStateImage As EventHandler(Of GetStateImageEventArgs)
        Public Event NodeCellStyle As EventHandler(Of GetCustomNodeCellStyleEventArgs)
        Public ReadOnly Appearance As New TreeListAppearance
        Public ReadOnly OptionsBehavior As New TreeListOptionsBehavior
        Public ReadOnly OptionsSelection As New TreeListOptionsSelection
        Public ReadOnly OptionsView As New TreeListOptionsView
        Public ReadOnly Columns As New List(Of TreeListColumn)
        Public ReadOnly Nodes As New List(Of TreeListNode)
        Public Property SelectImageList As ImageList
        Public Property StateImageList As ImageList
        Private ReadOnly lstAllNodes As New List(Of TreeListNode)
        Private objFocusedNode As TreeListNode
        Private intUpdating As Integer

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public Property FocusedNode As TreeListNode
            Get
                Return objFocusedNode
            End Get
            Set(ByVal value As TreeListNode)
                ' Setting the focused node here only repaints, while the real TreeList also raises
                ' its focus-change events; this stub declares no such event.
                objFocusedNode = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Adds a node whose values go to the columns in order; parentNodeId -1 adds a root node.</summary>
        Public Function AppendNode(ByVal nodeData As Object, ByVal parentNodeId As Integer, ByVal imageIndex As Integer, ByVal selectImageIndex As Integer, ByVal stateImageIndex As Integer) As TreeListNode
            Dim parent As TreeListNode = If(parentNodeId < 0, Nothing, lstAllNodes(parentNodeId))
            Dim node As New TreeListNode(Me, parent, lstAllNodes.Count, CType(nodeData, Object()), imageIndex, stateImageIndex)
            lstAllNodes.Add(node)
            If parent Is Nothing Then Nodes.Add(node) Else parent.Nodes.Add(node)
            Invalidate()
            Return node
        End Function

        Public Sub ExpandAll()
            For Each node As TreeListNode In lstAllNodes
                node.Expanded = True
            Next
            Invalidate()
        End Sub

        Public Sub BeginUpdate()
            intUpdating += 1
        End Sub

        Public Sub EndUpdate()
            intUpdating -= 1
            Invalidate()
        End Sub

        Friend Sub NodeChanged()
            If intUpdating = 0 Then Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ' The nodes that show, in order, with their depth.
        Private Function VisibleRows() As List(Of KeyValuePair(Of TreeListNode, Integer))
            Dim rows As New List(Of KeyValuePair(Of TreeListNode, Integer))
            Dim add As Action(Of List(Of TreeListNode), Integer) =
                Sub(list, level)
                    For Each node As TreeListNode In list
                        rows.Add(New KeyValuePair(Of TreeListNode, Integer)(node, level))
                        If node.Expanded Then add(node.Nodes, level + 1)
                    Next
                End Sub
            add(Nodes, 0)
            Return rows
        End Function

        Public Function CalcHitInfo(ByVal pt As Point) As TreeListHitInfo
            Dim hi As New TreeListHitInfo
            Dim rows = VisibleRows()
            Dim i As Integer = pt.Y \ RowHeight - 1
            If pt.Y < RowHeight OrElse i >= rows.Count Then Return hi
            hi.Node = rows(i).Key
            Dim x As Integer = 4 + rows(i).Value * 16
            ' Only the state image box and the rest of a row are told apart here, and a point in
            ' the header gives None, while the real CalcHitInfo also reports areas such as the
            ' expand button and column headers.
            hi.HitInfoType = If(pt.X >= x AndAlso pt.X < x + 16, HitInfoType.StateImage, HitInfoType.Cell)
            Return hi
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Dim node As TreeListNode = CalcHitInfo(e.Location).Node
            If node IsNot Nothing Then FocusedNode = node
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim rowFont As Font = If(Appearance.Row.Options.UseFont, Appearance.Row.Font, Font)
            g.FillRectangle(SystemBrushes.Control, 0, 0, Width, RowHeight)
            For Each col As TreeListColumn In Columns.FindAll(Function(c) c.VisibleIndex >= 0)
                ' Every visible caption is drawn at the same spot, while the real control gives
                ' each column its own header cell.
                g.DrawString(col.Caption, If(Appearance.HeaderPanel.Options.UseFont, Appearance.HeaderPanel.Font, Font), SystemBrushes.ControlText, 4, 4)
            Next
            Dim y As Integer = RowHeight
            For Each row In VisibleRows()
                Dim node As TreeListNode = row.Key
                Dim style As New GetCustomNodeCellStyleEventArgs With {.Node = node}
                style.Appearance.BackColor = BackColor
                RaiseEvent NodeCellStyle(Me, style)
                Dim textBrush As Brush = SystemBrushes.ControlText
                If node Is objFocusedNode Then
                    style.Appearance.BackColor = SystemColors.Highlight
                    textBrush = SystemBrushes.HighlightText
                End If
                Using back As New SolidBrush(style.Appearance.BackColor)
                    g.FillRectangle(back, 0, y, Width, RowHeight)
                End Using
                Dim x As Integer = 4 + row.Value * 16
                Dim stateArgs As New GetStateImageEventArgs With {.Node = node, .NodeImageIndex = node.StateImageIndex}
                RaiseEvent GetStateImage(Me, stateArgs)
                If StateImageList IsNot Nothing AndAlso stateArgs.NodeImageIndex < StateImageList.Images.Count Then g.DrawImage(StateImageList.Images(stateArgs.NodeImageIndex), x, y + 2)
                If SelectImageList IsNot Nothing AndAlso node.ImageIndex < SelectImageList.Images.Count Then g.DrawImage(SelectImageList.Images(node.ImageIndex), x + 18, y + 2)
                ' Each row shows only the first column's value, while the real control draws a
                ' cell for every visible column.
                g.DrawString(Convert.ToString(node.GetValue(Columns(0).FieldName)), rowFont, textBrush, x + 38, y + 4)
                y += RowHeight
            Next
        End Sub
    End Class

End Namespace

Namespace Global.DevExpress.XtraTreeList.Columns

    Public Class TreeListColumn
        Public Property Caption As String
        Public Property FieldName As String
        Public Property MinWidth As Integer
        Public Property Name As String
        Public Property VisibleIndex As Integer = -1
        Public Property Width As Integer
    End Class

End Namespace

Namespace Global.DevExpress.XtraTreeList.Nodes

    Public Class TreeListNode
        Public ReadOnly Property TreeList As TreeList
        Public ReadOnly Property ParentNode As TreeListNode
        Public ReadOnly Property Id As Integer
        Public ReadOnly Nodes As New List(Of TreeListNode)
        Friend Expanded As Boolean
        Friend ReadOnly ImageIndex As Integer, StateImageIndex As Integer
        Private ReadOnly objValues As Object()
        Private objTag As Object

        Friend Sub New(ByVal owner As TreeList, ByVal parent As TreeListNode, ByVal nodeId As Integer, ByVal values As Object(), ByVal image As Integer, ByVal stateImage As Integer)
            TreeList = owner
            ParentNode = parent
            Id = nodeId
            objValues = values
            ImageIndex = image
            StateImageIndex = stateImage
        End Sub

        Public Property Tag As Object
            Get
                Return objTag
            End Get
            Set(ByVal value As Object)
                objTag = value
                TreeList.NodeChanged()
            End Set
        End Property

        Public Function GetValue(ByVal fieldName As String) As Object
            Return Me(fieldName)
        End Function

        Default Public Property Item(ByVal fieldName As String) As Object
            Get
                Return objValues(TreeList.Columns.FindIndex(Function(c) c.FieldName = fieldName))
            End Get
            Set(ByVal value As Object)
                objValues(TreeList.Columns.FindIndex(Function(c) c.FieldName = fieldName)) = value
                TreeList.NodeChanged()
            End Set
        End Property
    End Class

End Namespace
