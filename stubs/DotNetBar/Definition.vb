' Stand-in for DevComponents DotNetBar: DotNetBarManager's definition and layout files (XML): the bars,
' their items (type, name, text, checked, visible, ...) and the dock tabs, written and read back.
Imports System.Xml

Namespace DevComponents.DotNetBar
    Partial Public Class DotNetBarManager
        Private Shared ReadOnly SiteNames As String() = {"Left", "Right", "Top", "Bottom", "Fill", "ToolbarLeft", "ToolbarRight", "ToolbarTop", "ToolbarBottom"}

        ''' <summary>Writes the bars with all their items and the manager's own items.</summary>
        Public Sub SaveDefinition(fileName As String)
            Dim doc As New XmlDocument()
            Dim root = doc.AppendChild(doc.CreateElement("dotnetbar"))
            Dim itemsEl = root.AppendChild(doc.CreateElement("items"))
            For Each it As BaseItem In mItems
                WriteItem(doc, itemsEl, it)
            Next
            Dim barsEl = root.AppendChild(doc.CreateElement("bars"))
            For Each b As Bar In mBars
                Dim be = WriteBar(doc, barsEl, b)
                For Each it As BaseItem In b.Items
                    WriteItem(doc, be, it)
                Next
            Next
            doc.Save(fileName)
        End Sub

        ''' <summary>Reads a definition back: bars and items by name (made when missing), then DefinitionLoaded.</summary>
        Public Sub LoadDefinition(fileName As String)
            Dim doc As New XmlDocument()
            doc.Load(fileName)
            Dim known = AllItems()
            Dim itemsEl = doc.DocumentElement.SelectSingleNode("items")
            If itemsEl IsNot Nothing Then
                For Each e As XmlElement In itemsEl.SelectNodes("item")
                    Dim it = ReadItem(e, known)
                    If it IsNot Nothing AndAlso Not mItems.Contains(it.Name) Then mItems.Add(it)
                Next
            End If
            Dim barsEl = doc.DocumentElement.SelectSingleNode("bars")
            If barsEl IsNot Nothing Then
                For Each be As XmlElement In barsEl.SelectNodes("bar")
                    Dim b = FindOrMakeBar(be)
                    Dim list As New List(Of BaseItem)
                    For Each e As XmlElement In be.SelectNodes("item")
                        Dim it = ReadItem(e, known)
                        If it IsNot Nothing Then list.Add(it)
                    Next
                    b.BeginInit()
                    b.Items.Clear()
                    For Each it In list
                        b.Items.Add(it)
                    Next
                    b.EndInit()
                    ReadBar(be, b)
                Next
            End If
            RaiseDefinitionLoaded()
        End Sub

        ''' <summary>Writes where the bars are and which dock tabs they hold and show.</summary>
        Public Sub SaveLayout(fileName As String)
            ' No bar sizes or floating positions are written here. A reload restores only the
            ' site, the child order, the visibility, the dock side and the dock tabs, whereas
            ' DotNetBar's layout files also keep bar sizes.
            Dim doc As New XmlDocument()
            Dim root = doc.AppendChild(doc.CreateElement("layout"))
            For Each b As Bar In mBars
                Dim be = WriteBar(doc, root, b)
                For Each d In b.Items.ToList().OfType(Of DockContainerItem)()
                    Dim de = DirectCast(be.AppendChild(doc.CreateElement("dock")), XmlElement)
                    de.SetAttribute("name", d.Name)
                    de.SetAttribute("visible", d.Visible.ToString())
                Next
            Next
            doc.Save(fileName)
        End Sub

        ''' <summary>Reads a layout back: bar visibility and dock side, dock tabs moved to their bar, shown or hidden, selected.</summary>
        Public Sub LoadLayout(fileName As String)
            Dim doc As New XmlDocument()
            doc.Load(fileName)
            For Each be As XmlElement In doc.DocumentElement.SelectNodes("bar")
                Dim b = FindOrMakeBar(be)
                For Each de As XmlElement In be.SelectNodes("dock")
                    Dim d = TryCast(GetItem(de.GetAttribute("name")), DockContainerItem)
                    If d Is Nothing Then Continue For
                    Dim from = TryCast(d.ContainerControl, Bar)
                    If from IsNot b Then
                        If from IsNot Nothing Then from.Items.Remove(d)
                        b.Items.Add(d)
                    End If
                    d.Visible = CBool(de.GetAttribute("visible"))
                Next
                ReadBar(be, b)
            Next
        End Sub

        Private Function WriteBar(doc As XmlDocument, parent As XmlNode, b As Bar) As XmlElement
            Dim be = DirectCast(parent.AppendChild(doc.CreateElement("bar")), XmlElement)
            be.SetAttribute("name", b.Name)
            be.SetAttribute("text", b.Text)
            be.SetAttribute("visible", b.WantsVisible.ToString())
            be.SetAttribute("bartype", b.BarType.ToString())
            be.SetAttribute("layouttype", b.LayoutType.ToString())
            be.SetAttribute("dockside", b.DockSide.ToString())
            be.SetAttribute("docktabalignment", b.DockTabAlignment.ToString())
            be.SetAttribute("selecteddocktab", b.SelectedDockTab.ToString())
            Dim site = TryCast(b.Parent, DockSite)
            Dim i = If(site Is Nothing, -1, Array.IndexOf(mSites, site))
            be.SetAttribute("site", If(i >= 0, SiteNames(i), ""))
            If site IsNot Nothing Then be.SetAttribute("index", site.Controls.GetChildIndex(b).ToString())
            Return be
        End Function

        Private Function FindOrMakeBar(be As XmlElement) As Bar
            Dim name = be.GetAttribute("name")
            Dim b = mBars(name)
            If b Is Nothing Then
                b = New Bar With {.Name = name, .Text = be.GetAttribute("text")}
                mBars.Add(b)
            End If
            Dim i = Array.IndexOf(SiteNames, be.GetAttribute("site"))
            Dim site = If(i >= 0, mSites(i), Nothing)
            If site IsNot Nothing AndAlso b.Parent IsNot site Then
                b.Dock = DockStyle.None
                site.Controls.Add(b)
            End If
            Return b
        End Function

        Private Shared Sub ReadBar(be As XmlElement, b As Bar)
            b.BarType = ParseEnum(be.GetAttribute("bartype"), b.BarType)
            b.LayoutType = ParseEnum(be.GetAttribute("layouttype"), b.LayoutType)
            b.DockSide = ParseEnum(be.GetAttribute("dockside"), b.DockSide)
            b.DockTabAlignment = ParseEnum(be.GetAttribute("docktabalignment"), b.DockTabAlignment)
            Dim sel As Integer
            If Integer.TryParse(be.GetAttribute("selecteddocktab"), sel) Then b.SelectedDockTab = sel
            Dim site = TryCast(b.Parent, DockSite)
            Dim idx As Integer
            If site IsNot Nothing AndAlso Integer.TryParse(be.GetAttribute("index"), idx) Then site.Controls.SetChildIndex(b, idx)
            Dim vis As Boolean
            If Boolean.TryParse(be.GetAttribute("visible"), vis) Then b.Visible = vis
        End Sub

        Private Shared Function ParseEnum(Of T As Structure)(s As String, fallback As T) As T
            Dim v As T
            If [Enum].TryParse(s, v) Then Return v
            Return fallback
        End Function

        Private Shared Sub WriteItem(doc As XmlDocument, parent As XmlNode, it As BaseItem)
            ' Only the attributes below are written, so shortcuts, images other than ImageIndex,
            ' and other item settings are lost on a reload in this stub.
            Dim e = DirectCast(parent.AppendChild(doc.CreateElement("item")), XmlElement)
            e.SetAttribute("type", it.GetType().FullName)
            e.SetAttribute("name", it.Name)
            e.SetAttribute("text", it.Text)
            e.SetAttribute("globalname", it.GlobalName)
            e.SetAttribute("globalitem", it.GlobalItem.ToString())
            e.SetAttribute("visible", it.Visible.ToString())
            e.SetAttribute("enabled", it.Enabled.ToString())
            e.SetAttribute("begingroup", it.BeginGroup.ToString())
            e.SetAttribute("tooltip", it.Tooltip)
            e.SetAttribute("category", it.Category)
            e.SetAttribute("description", it.Description)
            Dim b = TryCast(it, ButtonItem)
            If b IsNot Nothing Then
                e.SetAttribute("checked", b.Checked.ToString())
                e.SetAttribute("optiongroup", b.OptionGroup)
                e.SetAttribute("imageindex", b.ImageIndex.ToString())
                e.SetAttribute("autocheckonclick", b.AutoCheckOnClick.ToString())
            End If
            Dim c = TryCast(it, ComboBoxItem)
            If c IsNot Nothing Then e.SetAttribute("caption", c.Caption)
            For Each s As BaseItem In it.SubItems
                WriteItem(doc, e, s)
            Next
        End Sub

        ''' <summary>The item of that name already known (so controls and handlers stay), else a new one of the written type.</summary>
        Private Shared Function ReadItem(e As XmlElement, known As List(Of BaseItem)) As BaseItem
            Dim name = e.GetAttribute("name")
            Dim typeName = e.GetAttribute("type")
            Dim it = known.FirstOrDefault(Function(k) k.Name = name AndAlso k.GetType().FullName = typeName AndAlso k.Parent Is Nothing AndAlso k.ContainerControl Is Nothing)
            If it Is Nothing Then it = known.FirstOrDefault(Function(k) k.Name = name AndAlso k.GetType().FullName = typeName)
            If it IsNot Nothing Then
                known.Remove(it)
                Dim oldParent = it.Parent
                If oldParent IsNot Nothing Then oldParent.SubItems.Remove(it)
                Dim oldBar = TryCast(it.ContainerControl, Bar)
                If oldBar IsNot Nothing AndAlso it.Parent Is Nothing Then oldBar.Items.Remove(it)
            Else
                Dim t = GetType(BaseItem).Assembly.GetType(typeName)
                If t Is Nothing Then Return Nothing
                it = DirectCast(Activator.CreateInstance(t), BaseItem)
            End If
            it.Name = name
            it.Text = e.GetAttribute("text")
            it.GlobalName = e.GetAttribute("globalname")
            it.GlobalItem = Not e.HasAttribute("globalitem") OrElse CBool(e.GetAttribute("globalitem"))
            it.Visible = CBool(e.GetAttribute("visible"))
            it.Enabled = CBool(e.GetAttribute("enabled"))
            it.BeginGroup = CBool(e.GetAttribute("begingroup"))
            it.Tooltip = e.GetAttribute("tooltip")
            it.Category = e.GetAttribute("category")
            it.Description = e.GetAttribute("description")
            Dim b = TryCast(it, ButtonItem)
            If b IsNot Nothing AndAlso e.HasAttribute("checked") Then
                b.OptionGroup = e.GetAttribute("optiongroup")
                b.Checked = CBool(e.GetAttribute("checked"))
                b.ImageIndex = CInt(e.GetAttribute("imageindex"))
                b.AutoCheckOnClick = CBool(e.GetAttribute("autocheckonclick"))
            End If
            Dim c = TryCast(it, ComboBoxItem)
            If c IsNot Nothing Then c.Caption = e.GetAttribute("caption")
            Dim subs As New List(Of BaseItem)
            For Each se As XmlElement In e.SelectNodes("item")
                Dim s = ReadItem(se, known)
                If s IsNot Nothing Then subs.Add(s)
            Next
            it.SubItems.Clear()
            For Each s In subs
                it.SubItems.Add(s)
            Next
            Return it
        End Function
    End Class
End Namespace
