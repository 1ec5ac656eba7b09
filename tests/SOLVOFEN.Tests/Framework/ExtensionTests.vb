Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports SOLVOFEN.AO.Framework
Imports SOLVOFEN.solvofenSystem

Namespace AOFramework

    ''' <summary>
    ''' A1 and A3: an extension built on SolvofenBaseExtension started by the stand-in's ArcMap and
    ''' ArcCatalog, and the About command it puts on its toolbar.
    ''' </summary>
    Public Class ExtensionTests
        Inherits TestKit

        ''' <summary>An extension of one product, as a product derives it.</summary>
        Private Class ProductExtension
            Inherits SolvofenBaseExtension

            ''' <summary>
            ''' The product code passed to the base decides the name, toolbar and menu commands the
            ''' tests expect; EditingTools gives the names checked in the first test.
            ''' </summary>
            Public Sub New(productCode As SolvofenProductCode)
                MyBase.New(productCode)
            End Sub
        End Class

        ''' <summary>The About command of the Editing Tools, as a product derives it.</summary>
        Private Class EditingToolsAboutCommand
            Inherits SolvofenBaseAboutCommand

            Public Sub New()
                MyBase.New(SolvofenProductCode.EditingTools)
            End Sub

            ''' <summary>
            ''' Exposes the four inherited texts in the fixed order category, caption, message,
            ''' tooltip, so the test can compare all of them against one array.
            ''' </summary>
            Public Function Texts() As String()
                Return New String() {m_category, m_caption, m_message, m_toolTip}
            End Function
        End Class

        <Fact>
        Public Sub ArcMapStartsTheExtensionUnavailableAndItsAboutCommandShowsTheAboutForm()
            Dim application As New MxApplicationClass
            Dim commandBars As CommandBarsClass = DirectCast(application.Document.CommandBars, CommandBarsClass)
            Dim toolbar As CommandBarClass = commandBars.CreateBar("solvofenEditingTools.Toolbar")
            Dim aboutCommand As New EditingToolsAboutCommand
            commandBars.RegisterCommand("solvofenEditingTools.AboutCommand", aboutCommand)
            Dim extension As New ProductExtension(SolvofenProductCode.EditingTools)
            ' The log file can already hold text from earlier runs; its length before the
            ' extension starts marks where this run's lines begin, and is 0 when there is no file
            ' yet.
            Dim marker As Long = 0
            If File.Exists(extension.Logging.LogFileName) Then marker = New FileInfo(extension.Logging.LogFileName).Length

            ' Adding the extension starts it, and that is when the checkout happens; the licensing
            ' client's Checkout always returns Refused, so the extension must end up Unavailable.
            application.AddExtension(extension)

            ' The licence stand-in refuses: the checkout is rolled back, logged, and the state is Unavailable.
            Assert.Equal(esriExtensionState.esriESUnavailable, extension.State)
            ' Reads only what was appended after the marker, so older log entries cannot satisfy
            ' the assertions below.
            Dim log As String = File.ReadAllText(extension.Logging.LogFileName).Substring(CInt(marker))
            Assert.Contains("Checkout failed for product Zenlalia's Editing Tools.", log)
            Assert.Contains("refused", log)
            ' The test expects that an extension whose checkout was refused cannot be switched on,
            ' and that asking to do so raises a COM error.
            Assert.Throws(Of Runtime.InteropServices.COMException)(Sub() extension.State = esriExtensionState.esriESEnabled)
            Assert.Equal("Zenlalia's Editing Tools", extension.Name)
            Assert.Equal(extension.Name, extension.ProductName)
            Assert.StartsWith("Zenlalia's Editing Tools Editing Tools Version ", extension.Description)
            Assert.EndsWith("Tools for editing features.", extension.Description)
            ' The ID is the GUID of the derived class in "B" format (with braces), not that of the
            ' base class.
            Assert.Equal(GetType(ProductExtension).GUID.ToString("B"), extension.ID.Value)
            ' With ESRILicenseInfoClass.InstalledProduct left at its default of Basic, the host is
            ' not an Advanced or Standard seat.
            Assert.False(extension.IsArcEditorOrArcInfo)

            ' Once ArcMap is initialized the About command is on the product's toolbar, in a group of its own.
            Assert.Empty(toolbar.Items)
            ' The toolbar was empty until now, so the About command is added on the application's
            ' Initialized event and not when the extension starts.
            application.RaiseInitialized()
            Assert.Equal("solvofenEditingTools.AboutCommand", toolbar.Items.Single.Id)
            ' Group True means the command starts a group of its own on the toolbar.
            Assert.True(toolbar.Items.Single.Group)
            Assert.Equal(New String() {"Zenlalia's Editing Tools", "About Editing Tools...", "Launches the about dialog for Zenlalia's Editing Tools", "About Editing Tools"},
                         aboutCommand.Texts)

            ' A click shows the about form over ArcMap's window; the timer plays the user.
            Dim shown As String = Nothing
            Dim ownerHandle As IntPtr = IntPtr.Zero
            ' Each 50 ms tick looks for a visible about form, records its caption and owner, and
            ' closes it, so that Execute can return without anyone clicking.
            Using timer As New Timer With {.Interval = 50}
                AddHandler timer.Tick, Sub()
                                           ' Ticks that come before the form is shown find nothing
                                           ' and wait for the next tick.
                                           Dim form As SolvofenAboutForm = System.Windows.Forms.Application.OpenForms.OfType(Of SolvofenAboutForm).FirstOrDefault(Function(f) f.Visible)
                                           If form Is Nothing Then Exit Sub
                                           shown = form.Text
                                           If form.Owner IsNot Nothing Then ownerHandle = form.Owner.Handle
                                           form.Close()
                                       End Sub
                timer.Start()
                toolbar.Items.Single.Execute()
            End Using
            Assert.Equal("About Editing Tools", shown)
            ' The form must be owned by the window whose handle the application reports as hWnd.
            Assert.Equal(New IntPtr(application.hWnd), ownerHandle)

            application.Shutdown()
            ' Shutting down does not change the state that the refused checkout set.
            Assert.Equal(esriExtensionState.esriESUnavailable, extension.State)
        End Sub

        <Fact>
        Public Sub ArcCatalogGetsTheProductsCommandsOnItsContextMenus()
            Dim application As New GxApplicationClass
            Dim commandBars As CommandBarsClass = DirectCast(application.Document.CommandBars, CommandBarsClass)
            ' The menu is given ArcCatalog-like items so the test can see where the product's
            ' commands are inserted.
            Dim databaseMenu As CommandBarClass = commandBars.CreateBar("esriCatalogUI.GxDatabaseContextMenu")
            For Each id As String In {"Copy", "Paste", "Delete", "Rename", "Properties"}
                databaseMenu.Add(New UID With {.Value = id})
            Next
            Dim featureClassMenu As CommandBarClass = commandBars.CreateBar("esriCatalogUI.GxFeatureClassContextMenu")
            featureClassMenu.Add(New UID With {.Value = "Properties"})
            Dim extension As New ProductExtension(SolvofenProductCode.CbmTools)

            application.AddExtension(extension)
            application.RaiseInitialized()

            Assert.Equal(esriExtensionState.esriESUnavailable, extension.State)
            ' The product's commands must land just before Properties, in this order, leaving the
            ' existing items where they were.
            Assert.Equal(New String() {"Copy", "Paste", "Delete", "Rename", "solvofenCbmTools.CBMAdministratorCommand", "solvofenCbmTools.ValidateSyncBoundariesCommand",
                                       "solvofenCbmTools.UnregisterCBMLineCommand", "Properties"}, databaseMenu.Items.Select(Function(item) item.Id).ToArray)
            ' Only the first inserted command, at index 4, starts a group; the commands after it
            ' and all existing items do not.
            Assert.Equal(New Boolean() {False, False, False, False, True, False, False, False}, databaseMenu.Items.Select(Function(item) item.Group).ToArray)
            ' On a menu holding only Properties, the command still goes in before it.
            Assert.Equal(New String() {"solvofenCbmTools.RegisterAsCBMLineCommand", "Properties"}, featureClassMenu.Items.Select(Function(item) item.Id).ToArray)
            ' Menus the application does not have are skipped.
            Assert.Null(commandBars.Find(New UID With {.Value = "esriCatalogUI.GxRemoteDatabaseContextMenu"}, False, True))
            application.Shutdown()
        End Sub

        <Fact>
        Public Sub ShutdownDetachesEveryHostEventThatStartupAttached()
            ' Gives the editor a workspace with a point table to start an edit session on.
            Execute("CREATE TABLE Wells (OBJECTID INTEGER PRIMARY KEY, Shape POINT)")
            Dim workspace As ESRI.ArcGIS.Geodatabase.IWorkspace = DirectCast(Open(), ESRI.ArcGIS.Geodatabase.IWorkspace)
            Dim application As New MxApplicationClass
            Dim document As MxDocumentClass = DirectCast(application.Document, MxDocumentClass)
            Dim toolbar As CommandBarClass = DirectCast(document.CommandBars, CommandBarsClass).CreateBar("solvofenUtilityTools.Toolbar")
            Dim editor As New EditorClass
            application.AddExtension(editor)
            Dim extension As New ProductExtension(SolvofenProductCode.UtilityTools)
            application.AddExtension(extension)
            ' Starting the extension finds the Editor extension that was added to the application
            ' before it.
            Assert.Same(editor, extension.Editor)

            Dim raised As New List(Of String)
            AddHandler extension.NewOpenDocument, Sub() raised.Add("NewOpenDocument")
            AddHandler extension.ContentsChanged, Sub() raised.Add("ContentsChanged")
            AddHandler extension.VersionChanged, Sub(oldVersion, newVersion) raised.Add("VersionChanged")
            AddHandler extension.FocusMapChanged, Sub() raised.Add("FocusMapChanged")
            ' While attached, this handler blocks the close, so CloseDocument returns False; once
            ' it is detached the close goes through and returns True.
            AddHandler extension.BeforeCloseDocument, Sub(ByRef dontClose As Boolean) dontClose = True
            AddHandler extension.StartEditing, Sub() raised.Add("StartEditing")
            AddHandler extension.SaveEdits, Sub() raised.Add("SaveEdits")
            AddHandler extension.EditTemplateChanged, Sub(template) raised.Add("EditTemplateChanged")

            ' One event of each host source: application, document, focus map, map, page layout, editor.
            Dim playHost = Function() As Boolean
                               application.RaiseInitialized()
                               document.NewDocument()
                               Dim map As MapClass = DirectCast(document.FocusMap, MapClass)
                               map.FireContentsChanged()
                               map.FireVersionChanged(Nothing, Nothing)
                               ' Giving the page layout a new focus map is what raises
                               ' FocusMapChanged.
                               DirectCast(document.PageLayout, PageLayoutClass).FocusMap = New MapClass With {.Name = "Inset"}
                               editor.StartEditing(workspace)
                               editor.SaveEdits()
                               ' Setting the current template, even to Nothing, raises
                               ' EditTemplateChanged.
                               editor.CurrentTemplate = Nothing
                               ' Ends the edit session so the second run begins again from no
                               ' session.
                               editor.StopEditing(False)
                               Return document.CloseDocument()
                           End Function

            Assert.False(playHost())
            Assert.Equal(New String() {"NewOpenDocument", "ContentsChanged", "VersionChanged", "FocusMapChanged", "StartEditing", "SaveEdits", "EditTemplateChanged"}, raised.ToArray)
            ' The toolbar's one item is what the first Initialized event added.
            Assert.Equal(1, toolbar.Count)

            extension.Shutdown()
            raised.Clear()
            ' The same host events are raised again, but none of them may reach the handlers now.
            Assert.True(playHost())
            Assert.Empty(raised)
            ' A second Initialized event after shutdown must not add another item.
            Assert.Equal(1, toolbar.Count)
            ' Shutdown also drops the extension's reference to the editor.
            Assert.Null(extension.Editor)
        End Sub

    End Class

End Namespace
