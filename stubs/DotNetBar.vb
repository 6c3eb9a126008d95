' Stand-in for DevComponents.DotNetBar, a commercial control library that no package registry
' serves here. Only the members that src/ uses: the manager builds its bars from the plain XML
' definition named by DefinitionName (an embedded resource of the form's assembly) as Windows
' Forms tool strips, and raises ItemClick with the clicked BaseItem as sender.
Imports System.ComponentModel
Imports System.Xml

Namespace Global.DevComponents.DotNetBar

    Public Enum eShortcut
        F1
        CtrlC
        CtrlA
        CtrlV
        CtrlX
        CtrlZ
        Del
        Ins
    End Enum

    Public Enum eDotNetBarStyle
        Office2003
    End Enum

    Public Enum eBorderType
        None
        SingleLine
    End Enum

    Public Enum eColorSchemePart
        None
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
        ItemText
        BarBackground
        ItemPressedBackground
        ItemPressedBackground2
    End Enum

    ''' <summary>One named item; the same item may show in several bars and follows Enabled and Text in all of them.</summary>
    Public Class BaseItem
        Friend Views As New List(Of ToolStripItem)
        Private strText As String = ""
        Private blnEnabled As Boolean = True
        Public Property Name As String
        Public ReadOnly Property SystemItem As Boolean = False

        Public Property Text As String
            Get
                Return strText
            End Get
            Set(ByVal value As String)
                strText = value
                For Each v As ToolStripItem In Views
                    v.Text = value
                Next
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return blnEnabled
            End Get
            Set(ByVal value As Boolean)
                blnEnabled = value
                For Each v As ToolStripItem In Views
                    v.Enabled = value
                Next
            End Set
        End Property
    End Class

    Public Class Bar
        Public ReadOnly Items As New Dictionary(Of String, BaseItem)
        Friend Strip As ToolStrip
    End Class

    Public Class DockSite
        Inherits Panel
        Public Property BackgroundImageAlpha As Byte = 255
    End Class

    Public Class DotNetBarManager
        Inherits Component

        Public Event ItemClick As EventHandler
        Public ReadOnly AutoDispatchShortcuts As New List(Of eShortcut)
        Public Property DefinitionName As String
        Public Property ParentForm As Form
        Public Property Style As eDotNetBarStyle
        Public Property TopDockSite As DockSite
        Public Property BottomDockSite As DockSite
        Public Property LeftDockSite As DockSite
        Public Property RightDockSite As DockSite
        Private dicBars As Dictionary(Of String, Bar)
        Private ReadOnly dicItems As New Dictionary(Of String, BaseItem)

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property Bars As Dictionary(Of String, Bar)
            Get
                If dicBars Is Nothing Then LoadDefinition()
                Return dicBars
            End Get
        End Property

        Public Function GetItem(ByVal name As String) As BaseItem
            Dim item As BaseItem = Nothing
            If dicBars Is Nothing Then LoadDefinition()
            dicItems.TryGetValue(name, item)
            Return item
        End Function

        ''' <summary>Shows the popup bar of that name on a right-click in the control.</summary>
        Public Sub SetContextMenuEx(ByVal ctl As Control, ByVal name As String)
            ctl.ContextMenuStrip = CType(Bars(name).Strip, ContextMenuStrip)
        End Sub

        ' <bar name dock="Top|Bottom|Popup"><item name text [label="true"]/></bar>
        Private Sub LoadDefinition()
            dicBars = New Dictionary(Of String, Bar)
            Dim doc As New XmlDocument
            Using s As IO.Stream = ParentForm.GetType().Assembly.GetManifestResourceStream(DefinitionName)
                doc.Load(s)
            End Using
            For Each xBar As XmlElement In doc.DocumentElement.SelectNodes("bar")
                Dim b As New Bar
                Select Case xBar.GetAttribute("dock")
                    Case "Popup" : b.Strip = New ContextMenuStrip
                    Case "Bottom" : b.Strip = New StatusStrip : BottomDockSite.Controls.Add(b.Strip)
                    Case Else : b.Strip = New ToolStrip : TopDockSite.Controls.Add(b.Strip)
                End Select
                For Each xItem As XmlElement In xBar.SelectNodes("item")
                    Dim strName As String = xItem.GetAttribute("name")
                    If Not dicItems.ContainsKey(strName) Then dicItems(strName) = New BaseItem With {.Name = strName, .Text = xItem.GetAttribute("text")}
                    Dim item As BaseItem = dicItems(strName)
                    Dim view As ToolStripItem
                    If xItem.GetAttribute("label") = "true" Then
                        view = New ToolStripStatusLabel(item.Text)
                    ElseIf TypeOf b.Strip Is ContextMenuStrip Then
                        view = New ToolStripMenuItem(item.Text)
                    Else
                        view = New ToolStripButton(item.Text)
                    End If
                    view.Name = strName
                    AddHandler view.Click, Sub() RaiseEvent ItemClick(item, EventArgs.Empty)
                    b.Strip.Items.Add(view)
                    item.Views.Add(view)
                    b.Items(strName) = item
                Next
                dicBars(xBar.GetAttribute("name")) = b
            Next
        End Sub
    End Class

    ''' <summary>A colour taken from the colour scheme; only stored.</summary>
    Public Class ColorEx
        Public Property ColorSchemePart As eColorSchemePart
    End Class

    Public Class ItemStyle
        Public Property Alignment As StringAlignment
        Public Property Border As eBorderType
        Public Property GradientAngle As Integer
        Public ReadOnly BackColor1 As New ColorEx, BackColor2 As New ColorEx, BorderColor As New ColorEx, ForeColor As New ColorEx
    End Class

    ''' <summary>A panel that shows its Text as a caption bar.</summary>
    Public Class PanelEx
        Inherits Panel
        Public Property AntiAlias As Boolean
        Public ReadOnly Style As New ItemStyle

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim format As New StringFormat With {.Alignment = Style.Alignment, .LineAlignment = StringAlignment.Center}
            ' Paints with fixed system colours and ignores Style's colours, gradient angle and
            ' border, as well as AntiAlias. The library's PanelEx draws its background and border
            ' from Style.
            e.Graphics.FillRectangle(SystemBrushes.ControlLight, ClientRectangle)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
            e.Graphics.DrawString(Text, Font, SystemBrushes.ControlText, ClientRectangle, format)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub
    End Class

    ''' <summary>A splitter that resizes the panel docked before it; the colours are only stored.</summary>
    Public Class ExpandableSplitter
        Inherits Splitter
        Public Property BackColor2 As Color
        Public Property ExpandFillColor As Color
        Public Property ExpandLineColor As Color
        Public Property GripDarkColor As Color
        Public Property GripLightColor As Color
        Public Property HotBackColor As Color
        Public Property HotBackColor2 As Color
        Public Property HotExpandFillColor As Color
        Public Property HotExpandLineColor As Color
        Public Property HotGripDarkColor As Color
        Public Property HotGripLightColor As Color
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property ExpandFillColorSchemePart As eColorSchemePart
        Public Property ExpandLineColorSchemePart As eColorSchemePart
        Public Property GripDarkColorSchemePart As eColorSchemePart
        Public Property GripLightColorSchemePart As eColorSchemePart
        Public Property HotBackColorSchemePart As eColorSchemePart
        Public Property HotBackColor2SchemePart As eColorSchemePart
        Public Property HotExpandFillColorSchemePart As eColorSchemePart
        Public Property HotExpandLineColorSchemePart As eColorSchemePart
        Public Property HotGripDarkColorSchemePart As eColorSchemePart
        Public Property HotGripLightColorSchemePart As eColorSchemePart
    End Class

End Namespace
