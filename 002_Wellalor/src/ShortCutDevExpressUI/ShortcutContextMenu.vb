' Builds a DevExpress popup menu of the shortcuts a ShortcutManager keeps for one named type. It
' has fixed entries for creating a shortcut, for opening the manage dialog for shortcuts or for
' categories, and for alphabetical, recent, most-used and common submenus. The constructor
' resolves the captions, creates the seven fixed top-level links once and hooks BeforePopup. The
' shortcut entries are filled by BuildMenu on the first popup, and ClearMenu plus BuildMenu
' rebuild them only when the manager reports the type as modified. Every shortcut entry carries
' its ShortcutBase in Tag and sends clicks to the caller's click handler.
Imports System.Windows.Forms
Imports DevExpress.XtraBars
Imports ShortCutFramework
Namespace ShortCutDevExpressUI
Public Class ShortcutContextMenu
    Inherits PopupMenu
#Region "Strings"
    ''' <summary>
    ''' Fallback captions, read for any caption left null or empty in the ShortcutContextMenuStrings
    ''' passed to the constructor. SetStrings may rewrite them with the type names before they are
    ''' read.
    ''' </summary>
    Public Default_MenuItem_ShortcutNew As String
    Public Default_MenuItem_ShortcutManage As String
    Public Default_MenuItem_CategoriesManage As String
    Public Default_MenuItem_ShortcutRecent As String
    Public Default_MenuItem_ShortcutMostUsed As String
    Public Default_MenuItem_ShortcutAlphabetical As String
    Public Default_MenuItem_ShortcutCommon As String

    ''' <summary>
    ''' Caller-supplied captions. Any field that is null or empty falls back to the matching
    ''' Default_ field, and a null instance is treated as if every field were empty.
    ''' </summary>
    Public Class ShortcutContextMenuStrings
        Public MenuItem_ShortcutNew As String
        Public MenuItem_ShortcutManage As String
        Public MenuItem_CategoriesManage As String
        Public MenuItem_ShortcutRecent As String
        Public MenuItem_ShortcutMostUsed As String
        Public MenuItem_ShortcutAlphabetical As String
        Public MenuItem_ShortcutCommon As String
    End Class
#End Region
#Region "Members"
    ''' <summary>
    ''' Captions after fallback resolution. SetMenu reads them once, so changing them later does not
    ''' relabel existing items.
    ''' </summary>
    Private m_strMenuTextCaption_New As String
    Private m_strMenuTextCaption_Shortcuts As String
    Private m_strMenuTextCaption_Categories As String
    Private m_strSubMenuTextCaption_ShortcutRecent As String
    Private m_strSubMenuTextCaption_ShortcutMostUsed As String
    Private m_strSubMenuTextCaption_ShortcutAlphabetical As String
    Private m_strSubMenuTextCaption_ShortcutCommon As String
    Private m_strName As String
    Private m_TypeWS As Type
    Private m_ShortcutManager As ShortcutManager
    Private m_ShortcutClickHandler As ItemClickEventHandler
    Private m_ShortcutNewHandler As ItemClickEventHandler
    Private m_BeforePopupHandler As System.ComponentModel.CancelEventHandler
    ''' <summary>
    ''' Taken from the menu's own Manager property in the constructor. Every fixed and dynamic item
    ''' is created against it.
    ''' </summary>
    Private m_Manager As BarManager
    Private m_barButtonItem_New As BarButtonItem
    Private m_barButtonItem_ShortcutManage As BarButtonItem
    Private m_barButtonItem_CategoriesManage As BarButtonItem
    Private m_ShowDescriptionOnMouse As ShowDescriptionOnMouseOver
    Private m_ClearDescriptionOnMouse As ClearDescriptionOnMouseMouseLeave
    Private m_barSubItem_ShortcutRecent As BarSubItem
    ''' <summary>
    ''' The links of the fixed submenus are kept so BuildMenu can hide them and ClearMenu can use
    ''' barItemLink_Common as its anchor.
    ''' </summary>
    Private barItemLink_Recent As BarItemLink
    Private m_barSubItem_ShortcutMostUsed As BarSubItem
    Private barItemLink_MostUsed As BarItemLink
    Private m_barSubItem_ShortcutCommon As BarSubItem
    Private barItemLink_Common As BarItemLink
    Private m_barSubItem_ShortcutAlphabetical As BarSubItem
    Private barItemLink_Alphabetical As BarItemLink
    Private m_Owner As IWin32Window
    ''' <summary>
    ''' True once BuildMenu has added the dynamic entries and False after ClearMenu has removed
    ''' them. BeforePopup uses it to choose between a first build and a conditional rebuild.
    ''' </summary>
    Private m_bUpdating As Boolean
    ''' <summary>
    ''' Passed as the count limit for the Recent submenu. A value of 0 hides that submenu.
    ''' </summary>
    Public Property RecentItemsToShow As Integer
    ''' <summary>
    ''' When above 0, that many recent shortcuts are also placed directly on the top level, just
    ''' above the Common submenu.
    ''' </summary>
    Public Property RecentItemsToShowSeparately As Integer
    ''' <summary>
    ''' Passed as the count limit for the Most used submenu. A value of 0 hides that submenu.
    ''' </summary>
    Public Property MostUsedItemsToShow As Integer
    Private m_DialogEditShortcutStrings As DialogEditShortcut.DialogEditShortcutStrings
    Private m_DialogEditCategoryStrings As DialogEditCategory.DialogEditCategoryStrings
    Private m_DialogManageStrings As DialogManage.DialogManageStrings
    ''' <summary>
    ''' Forwarded to both manage dialogs. It also keeps the manage-shortcuts button enabled when the
    ''' type has no shortcuts.
    ''' </summary>
    Private Property bAutoUpdate As Boolean

    Private Property ShortcutManager As ShortcutManager
        Get
            Return m_ShortcutManager
        End Get
        Set(value As ShortcutManager)
            m_ShortcutManager = value
        End Set
    End Property
#End Region
#Region "Delegates"
    ''' <summary>
    ''' Callbacks the caller supplies to show or clear a shortcut description. Either one may be
    ''' Nothing, and the handlers below then do nothing.
    ''' </summary>
    Public Delegate Sub ClearDescriptionOnMouseMouseLeave()
    Public Delegate Sub ShortCut_Click(ByVal sender As Object, ByVal e As ItemClickEventArgs)
    Public Delegate Sub ShortCut_New(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub ShowDescriptionOnMouseOver(ByVal strDescription As String)
#End Region

    ''' <summary>
    ''' The order of steps matters. SetStrings must adjust the defaults before the caption fallbacks
    ''' read them, SetMenu needs the resolved captions, and the internal BeforePopup handler is
    ''' added last so the caller's handler, subscribed inside SetMenu, is registered ahead of it.
    ''' </summary>
    Public Sub New(ByVal scManager As ShortcutManager, ByVal strName As String, ByVal typeWS As Type,
                   ByVal shortcutClickHandler As ItemClickEventHandler, ByVal shortcutNewHandler As ItemClickEventHandler,
                   ByVal owner As IWin32Window, ByVal beforePopupHandler As System.ComponentModel.CancelEventHandler,
                   ByVal showDescriptionOnMouse As ShowDescriptionOnMouseOver, ByVal clearDescriptionOnMouse As ClearDescriptionOnMouseMouseLeave,
                   ByVal recentItems As Integer, ByVal recentItemsSeparately As Integer, ByVal mostUsedItems As Integer,
                   ByVal menuStrings As ShortcutContextMenuStrings,
                   ByVal editShortcutStrings As DialogEditShortcut.DialogEditShortcutStrings,
                   ByVal editCategoryStrings As DialogEditCategory.DialogEditCategoryStrings,
                   ByVal manageStrings As DialogManage.DialogManageStrings,
                   ByVal autoUpdate As Boolean)
        ShortcutManager = scManager
        m_strName = strName
        m_TypeWS = typeWS
        m_ShortcutClickHandler = shortcutClickHandler
        m_ShortcutNewHandler = shortcutNewHandler
        m_Owner = owner
        m_BeforePopupHandler = beforePopupHandler
        m_ShowDescriptionOnMouse = showDescriptionOnMouse
        m_ClearDescriptionOnMouse = clearDescriptionOnMouse
        RecentItemsToShow = recentItems
        RecentItemsToShowSeparately = recentItemsSeparately
        MostUsedItemsToShow = mostUsedItems
        m_DialogEditShortcutStrings = editShortcutStrings
        m_DialogEditCategoryStrings = editCategoryStrings
        m_DialogManageStrings = manageStrings
        bAutoUpdate = autoUpdate
        m_Manager = Me.Manager

        SetStrings()
        ' A missing strings object is replaced by an empty one, so every caption takes its
        ' default.
        If menuStrings Is Nothing Then menuStrings = New ShortcutContextMenuStrings()
        m_strMenuTextCaption_New = If(String.IsNullOrEmpty(menuStrings.MenuItem_ShortcutNew), Default_MenuItem_ShortcutNew, menuStrings.MenuItem_ShortcutNew)
        m_strMenuTextCaption_Shortcuts = If(String.IsNullOrEmpty(menuStrings.MenuItem_ShortcutManage), Default_MenuItem_ShortcutManage, menuStrings.MenuItem_ShortcutManage)
        m_strMenuTextCaption_Categories = If(String.IsNullOrEmpty(menuStrings.MenuItem_CategoriesManage), Default_MenuItem_CategoriesManage, menuStrings.MenuItem_CategoriesManage)
        m_strSubMenuTextCaption_ShortcutRecent = If(String.IsNullOrEmpty(menuStrings.MenuItem_ShortcutRecent), Default_MenuItem_ShortcutRecent, menuStrings.MenuItem_ShortcutRecent)
        m_strSubMenuTextCaption_ShortcutMostUsed = If(String.IsNullOrEmpty(menuStrings.MenuItem_ShortcutMostUsed), Default_MenuItem_ShortcutMostUsed, menuStrings.MenuItem_ShortcutMostUsed)
        m_strSubMenuTextCaption_ShortcutAlphabetical = If(String.IsNullOrEmpty(menuStrings.MenuItem_ShortcutAlphabetical), Default_MenuItem_ShortcutAlphabetical, menuStrings.MenuItem_ShortcutAlphabetical)
        m_strSubMenuTextCaption_ShortcutCommon = If(String.IsNullOrEmpty(menuStrings.MenuItem_ShortcutCommon), Default_MenuItem_ShortcutCommon, menuStrings.MenuItem_ShortcutCommon)

        SetMenu()
        AddHandler Me.BeforePopup, AddressOf ShortcutContextMenu_BeforePopup
    End Sub

    ''' <summary>
    ''' Changes the defaults only when the manager holds both a singular and a plural name under
    ''' m_strName. If either lookup fails, all seven defaults stay as they are.
    ''' </summary>
    Private Sub SetStrings()
        'Setting the Strings
        Dim strTypeNameSingular As String = String.Empty
        Dim strTypeNamePlural As String = String.Empty
        If m_ShortcutManager.TypeNamesSingular.TryGetValue(m_strName, strTypeNameSingular) Then
            If m_ShortcutManager.TypeNamesPlural.TryGetValue(m_strName, strTypeNamePlural) Then
                Default_MenuItem_ShortcutNew = Utilities.UniqueReplace(Default_MenuItem_ShortcutNew, strTypeNameSingular, strTypeNamePlural)
                Default_MenuItem_ShortcutManage = Utilities.UniqueReplace(Default_MenuItem_ShortcutManage, strTypeNameSingular, strTypeNamePlural)
                Default_MenuItem_CategoriesManage = Utilities.UniqueReplace(Default_MenuItem_CategoriesManage, strTypeNameSingular, strTypeNamePlural)
                Default_MenuItem_ShortcutRecent = Utilities.UniqueReplace(Default_MenuItem_ShortcutRecent, strTypeNameSingular, strTypeNamePlural)
                Default_MenuItem_ShortcutMostUsed = Utilities.UniqueReplace(Default_MenuItem_ShortcutMostUsed, strTypeNameSingular, strTypeNamePlural)
                Default_MenuItem_ShortcutAlphabetical = Utilities.UniqueReplace(Default_MenuItem_ShortcutAlphabetical, strTypeNameSingular, strTypeNamePlural)
                Default_MenuItem_ShortcutCommon = Utilities.UniqueReplace(Default_MenuItem_ShortcutCommon, strTypeNameSingular, strTypeNamePlural)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the seven fixed top-level links in this order: New, Manage shortcuts, Manage
    ''' categories, Alphabetical, Recent, Most used, Common. Separators precede Manage categories,
    ''' Alphabetical and Common. ClearMenu relies on exactly these seven links remaining.
    ''' </summary>
    Private Sub SetMenu()
        If m_BeforePopupHandler IsNot Nothing Then
            AddHandler Me.BeforePopup, m_BeforePopupHandler
        End If

        'Add new Object
        m_barButtonItem_New = New BarButtonItem(m_Manager, m_strMenuTextCaption_New)
        ' The caller's handler receives clicks on New. EnableSaveShortcuts can disable this button
        ' later.
        AddHandler m_barButtonItem_New.ItemClick, m_ShortcutNewHandler
        ItemLinks.Add(m_barButtonItem_New)

        'Add Manage Shortcuts
        m_barButtonItem_ShortcutManage = New BarButtonItem(m_Manager, m_strMenuTextCaption_Shortcuts)
        AddHandler m_barButtonItem_ShortcutManage.ItemClick, AddressOf ManageShortcuts_Click
        ItemLinks.Add(m_barButtonItem_ShortcutManage)

        m_barButtonItem_CategoriesManage = New BarButtonItem(m_Manager, m_strMenuTextCaption_Categories)
        AddHandler m_barButtonItem_CategoriesManage.ItemClick, AddressOf CategoriesManage_Click
        ' ItemLinks.Add returns the new link, so the separator is set on it directly.
        ItemLinks.Add(m_barButtonItem_CategoriesManage).BeginGroup = True

        m_barSubItem_ShortcutAlphabetical = New BarSubItem(m_Manager, m_strSubMenuTextCaption_ShortcutAlphabetical)
        barItemLink_Alphabetical = Me.ItemLinks.Add(m_barSubItem_ShortcutAlphabetical)
        barItemLink_Alphabetical.BeginGroup = True

        m_barSubItem_ShortcutRecent = New BarSubItem(m_Manager, m_strSubMenuTextCaption_ShortcutRecent)
        barItemLink_Recent = Me.ItemLinks.Add(m_barSubItem_ShortcutRecent)

        m_barSubItem_ShortcutMostUsed = New BarSubItem(m_Manager, m_strSubMenuTextCaption_ShortcutMostUsed)
        barItemLink_MostUsed = Me.ItemLinks.Add(m_barSubItem_ShortcutMostUsed)

        m_barSubItem_ShortcutCommon = New BarSubItem(m_Manager, m_strSubMenuTextCaption_ShortcutCommon)
        barItemLink_Common = Me.ItemLinks.Add(m_barSubItem_ShortcutCommon)
        barItemLink_Common.BeginGroup = True
    End Sub

    ''' <summary>
    ''' Fills the fixed submenus and adds the dynamic top-level entries from fresh manager queries.
    ''' It assumes the previous contents were removed by ClearMenu, otherwise entries would be
    ''' duplicated.
    ''' </summary>
    Private Sub BuildMenu()

        Dim barButtonItem_Recent As BarButtonItem = Nothing
        Dim barButtonItem_Shortcut As BarButtonItem = Nothing
        Dim barSubItem_Categories As BarSubItem = Nothing

        For Each Shortcut As ShortcutBase In Me.ShortcutManager.GetAllShortcuts(Me.m_strName, Me.m_TypeWS)
            barButtonItem_Shortcut = New BarButtonItem(m_Manager, Shortcut.Name)
            barButtonItem_Shortcut.Tag = Shortcut
            AddHandler barButtonItem_Shortcut.ItemClick, m_ShortcutClickHandler
            m_barSubItem_ShortcutAlphabetical.ItemLinks.Add(barButtonItem_Shortcut)
        Next

        For Each Shortcut As ShortcutBase In Me.ShortcutManager.GetRecentUsedShortcuts(Me.m_strName, Me.m_TypeWS, Me.RecentItemsToShow)
            barButtonItem_Shortcut = New BarButtonItem(m_Manager, Shortcut.Name)
            barButtonItem_Shortcut.Tag = Shortcut
            AddHandler barButtonItem_Shortcut.ItemClick, m_ShortcutClickHandler
            m_barSubItem_ShortcutRecent.ItemLinks.Add(barButtonItem_Shortcut)
        Next
        ' The Recent link is visible only when a nonzero limit is set and the query returned
        ' something. For example, a limit of 5 with no usage history leaves it hidden.
        barItemLink_Recent.Visible = (Me.RecentItemsToShow <> 0) AndAlso (m_barSubItem_ShortcutRecent.ItemLinks.Count <> 0)

        For Each Shortcut As ShortcutBase In Me.ShortcutManager.GetMostUsedShortcuts(Me.m_strName, Me.m_TypeWS, Me.MostUsedItemsToShow)
            barButtonItem_Shortcut = New BarButtonItem(m_Manager, Shortcut.Name)
            barButtonItem_Shortcut.Tag = Shortcut
            AddHandler barButtonItem_Shortcut.ItemClick, m_ShortcutClickHandler
            m_barSubItem_ShortcutMostUsed.ItemLinks.Add(barButtonItem_Shortcut)
        Next
        barItemLink_MostUsed.Visible = (Me.MostUsedItemsToShow <> 0) AndAlso (m_barSubItem_ShortcutMostUsed.ItemLinks.Count <> 0)

        Dim iItem As Integer = 0
        Dim barItemLink_Listitem As BarItemLink = Nothing

        If Me.RecentItemsToShowSeparately > 0 Then
            For Each Shortcut As ShortcutBase In Me.ShortcutManager.GetRecentUsedShortcuts(Me.m_strName, Me.m_TypeWS, Me.RecentItemsToShowSeparately)
                barButtonItem_Recent = New BarButtonItem(m_Manager, Shortcut.Name)
                barButtonItem_Recent.Tag = Shortcut
                AddHandler barButtonItem_Recent.ItemClick, m_ShortcutClickHandler
                ' Each insert lands directly above Common, so the query order is kept. With recent
                ' A, B and C, the top level reads Most used, A, B, C, Common.
                barItemLink_Listitem = Me.ItemLinks.Insert(barItemLink_Common, barButtonItem_Recent)
                ' Only the first inserted entry gets a separator, which sets the whole recent
                ' block apart from the fixed submenus above it.
                If iItem = 0 Then
                    barItemLink_Listitem.BeginGroup = True
                End If
                iItem += 1
            Next
        End If

        ' Shortcuts with an empty category string go into the Common submenu.
        For Each Shortcut As ShortcutBase In Me.ShortcutManager.GetShortcutsByCategory(Me.m_strName, Me.m_TypeWS, String.Empty)
            barButtonItem_Shortcut = New BarButtonItem(m_Manager, Shortcut.Name)
            barButtonItem_Shortcut.Tag = Shortcut
            AddHandler barButtonItem_Shortcut.ItemClick, m_ShortcutClickHandler
            m_barSubItem_ShortcutCommon.ItemLinks.Add(barButtonItem_Shortcut)
        Next

        ' Each category becomes its own submenu appended after Common. That is why ClearMenu can
        ' strip everything past Common.
        For Each sCategory As String In Me.ShortcutManager.GetCategories(Me.m_strName, False)
            barSubItem_Categories = New BarSubItem(m_Manager, sCategory)
            For Each Shortcut As ShortcutBase In Me.ShortcutManager.GetShortcutsByCategory(Me.m_strName, Me.m_TypeWS, sCategory)
                barButtonItem_Shortcut = New BarButtonItem(m_Manager, Shortcut.Name)
                barButtonItem_Shortcut.Tag = Shortcut
                AddHandler barButtonItem_Shortcut.ItemClick, m_ShortcutClickHandler
                barSubItem_Categories.ItemLinks.Add(barButtonItem_Shortcut)
            Next
            Me.ItemLinks.Add(barSubItem_Categories)
        Next
        m_bUpdating = True

    End Sub

    ''' <summary>
    ''' Removes the dynamic entries. Because the seven fixed links stay, the fixed submenus and
    ''' their link fields remain valid. For example, with 3 separate recent items and 2 categories
    ''' there are 12 links and Common sits at index 9. The first loop removes indexes 11 and 10, and
    ''' the second removes 8, 7 and 6, leaving 7 links.
    ''' </summary>
    Private Sub ClearMenu()
        Dim iIndex As Integer

        ' The children of the four fixed submenus are disposed, but the submenus themselves are
        ' kept.
        DisposeLinkedItems(m_barSubItem_ShortcutAlphabetical.ItemLinks)
        DisposeLinkedItems(m_barSubItem_ShortcutRecent.ItemLinks)
        DisposeLinkedItems(m_barSubItem_ShortcutMostUsed.ItemLinks)
        DisposeLinkedItems(m_barSubItem_ShortcutCommon.ItemLinks)

        iIndex = Me.ItemLinks.IndexOf(barItemLink_Common)
        While Me.ItemLinks.Count > iIndex + 1
            RemoveAndDispose(Me.ItemLinks, Me.ItemLinks.Count - 1)
        End While
        ' The separately listed recent items sit just before Common, so stepping iIndex backwards
        ' removes them until only the fixed seven remain.
        While Me.ItemLinks.Count > 7
            iIndex -= 1
            RemoveAndDispose(Me.ItemLinks, iIndex)
        End While
        m_bUpdating = False
    End Sub

    Private Sub DisposeLinkedItems(links As BarItemLinkCollection)
        While links.Count > 0
            RemoveAndDispose(links, links.Count - 1)
        End While
    End Sub

    ''' <summary>
    ''' The link is removed before its item is disposed. A submenu is emptied recursively first, so
    ''' nested shortcut items are disposed as well.
    ''' </summary>
    Private Sub RemoveAndDispose(links As BarItemLinkCollection, iIndex As Integer)
        Dim item As BarItem = links(iIndex).Item
        links.RemoveAt(iIndex)
        If TypeOf item Is BarSubItem Then DisposeLinkedItems(DirectCast(item, BarSubItem).ItemLinks)
        item.Dispose()
    End Sub

#Region "Private properties and event handlers"

    ''' <summary>
    ''' Passes the description of the ShortcutBase in the sender's Tag to the show-description
    ''' callback. It returns without action when there is no callback or the sender is not a
    ''' ToolStripMenuItem.
    ''' </summary>
    Private Sub ShortcutUse_ClickHandler(sender As Object, e As EventArgs)
        Dim shC As ShortcutBase
        If m_ShowDescriptionOnMouse Is Nothing Then Exit Sub
        Dim s2 As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
        If s2 Is Nothing Then Exit Sub
        shC = TryCast(s2.Tag, ShortcutBase)

        m_ShowDescriptionOnMouse.Invoke(shC.Description)

    End Sub

    Private Sub ShortcutUse_ClickLeave(sender As Object, e As EventArgs)
        If m_ClearDescriptionOnMouse Is Nothing Then Exit Sub
        m_ClearDescriptionOnMouse.Invoke()
    End Sub

    ''' <summary>
    ''' Opens DialogManage modally with bOnlyManage set to True. The dialog is owned by m_Owner when
    ''' one was given, and the Using block disposes it after it closes.
    ''' </summary>
    Private Sub ManageShortcuts_Click(sender As Object, e As EventArgs)
        Dim bOnlyManage As Boolean = True
        Using dlgManage As New DialogManage(bOnlyManage, m_strName, m_TypeWS,
                                            Me.ShortcutManager,
                                            m_DialogManageStrings, m_DialogEditShortcutStrings, m_DialogEditCategoryStrings, bAutoUpdate)
            If m_Owner Is Nothing Then
                dlgManage.ShowDialog()
            Else
                dlgManage.ShowDialog(m_Owner)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Opens the same dialog with bOnlyManage set to False. Apart from that, the arguments and the
    ''' owner handling match ManageShortcuts_Click.
    ''' </summary>
    Private Sub CategoriesManage_Click(sender As Object, e As EventArgs)
        Dim bOnlyManage As Boolean = False
        Using dlgManage As New DialogManage(bOnlyManage, m_strName, m_TypeWS,
                                            Me.ShortcutManager,
                                            m_DialogManageStrings, m_DialogEditShortcutStrings, m_DialogEditCategoryStrings, bAutoUpdate)
            If m_Owner Is Nothing Then
                dlgManage.ShowDialog()
            Else
                dlgManage.ShowDialog(m_Owner)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' On the first popup the menu is always built. Later popups rebuild it only when the manager
    ''' reports the type as modified, and the existing entries are reused otherwise. The enabled
    ''' states below are refreshed on every popup.
    ''' </summary>
    Private Sub ShortcutContextMenu_BeforePopup(sender As Object, e As System.ComponentModel.CancelEventArgs)

        If Me.m_bUpdating Then
            If Me.ShortcutManager.IsTypeModified(Me.m_strName) Then
                ClearMenu()
                BuildMenu()
            End If
        Else
            BuildMenu()
        End If
        ' Not binds tighter than Or, so this reads (Not IsEmpty) Or bAutoUpdate. Because Or does
        ' not short-circuit, IsEmpty is always evaluated.
        Me.m_barButtonItem_ShortcutManage.Enabled = Not Me.ShortcutManager.IsEmpty(Me.m_strName, True) Or Me.bAutoUpdate
        Me.m_barButtonItem_CategoriesManage.Enabled = Me.ShortcutManager.GetCategoriesCount(Me.m_strName, True) > 0
        ' The Alphabetical and Common submenus are disabled rather than hidden when they have no
        ' entries, unlike Recent and Most used.
        Me.m_barSubItem_ShortcutAlphabetical.Enabled = Me.m_barSubItem_ShortcutAlphabetical.ItemLinks.Count > 0
        Me.m_barSubItem_ShortcutCommon.Enabled = Me.m_barSubItem_ShortcutCommon.ItemLinks.Count > 0

    End Sub

    ''' <summary>
    ''' Enables or disables only the New button. The menu's other entries keep their state.
    ''' </summary>
    Public Sub EnableSaveShortcuts(bEnable As Boolean)
        Me.m_barButtonItem_New.Enabled = bEnable
    End Sub
#End Region
End Class
End Namespace
