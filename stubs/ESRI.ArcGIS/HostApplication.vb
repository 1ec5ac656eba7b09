' Stands in for ArcGIS Desktop itself, the host program: an ArcMap-like and an ArcCatalog-like
' application with their document and command bars. A caller (a test or an example) builds the
' scene on these objects and raises the host's events through them. No ArcGIS is to be had here.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI

Namespace ESRI.ArcGIS.Framework

    ''' <summary>What the host's own extensions share: their name, and the application they are started with.</summary>
    Public MustInherit Class HostExtension
        Implements IExtension

        Protected Application As IApplication = Nothing

        Protected Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String Implements IExtension.Name

        Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
            Application = TryCast(initializationData, IApplication)
        End Sub

        Public Sub Shutdown() Implements IExtension.Shutdown
            Application = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' What both applications share: the document, the main window, the current tool and the
    ''' extensions, which are started with the application when added.
    ''' </summary>
    Public MustInherit Class HostApplication
        Implements IApplication, IApplicationStatusEvents_Event

        Private ReadOnly _extensions As New List(Of IExtension)
        Private _window As Form = Nothing

        Public Event Initialized As IApplicationStatusEvents_InitializedEventHandler Implements IApplicationStatusEvents_Event.Initialized

        Public MustOverride ReadOnly Property Document As IDocument Implements IApplication.Document

        Public Property CurrentTool As ICommandItem Implements IApplication.CurrentTool

        ''' <summary>The handle of the application's main window.</summary>
        Public ReadOnly Property hWnd As Integer Implements IApplication.hWnd
            Get
                If _window Is Nothing Then _window = New Form
                Return _window.Handle.ToInt32
            End Get
        End Property

        ''' <summary>Starts the extension with this application and keeps it.</summary>
        Public Sub AddExtension(extension As IExtension)
            Dim initializationData As Object = Me
            extension.Startup(initializationData)
            _extensions.Add(extension)
        End Sub

        Public Function FindExtensionByName(extensionName As String) As IExtension Implements IApplication.FindExtensionByName
            For Each extension As IExtension In _extensions
                If String.Equals(extension.Name, extensionName, StringComparison.OrdinalIgnoreCase) Then Return extension
            Next
            Return Nothing
        End Function

        ''' <summary>The application has finished starting: raises Initialized.</summary>
        Public Sub RaiseInitialized()
            RaiseEvent Initialized()
        End Sub

        ''' <summary>Shuts every extension down, last added first.</summary>
        Public Sub Shutdown()
            For i As Integer = _extensions.Count - 1 To 0 Step -1
                _extensions(i).Shutdown()
            Next
            _extensions.Clear()
            If _window IsNot Nothing Then _window.Dispose()
            _window = Nothing
        End Sub
    End Class

    ''' <summary>A document with command bars (ArcCatalog's document).</summary>
    Public Class DocumentClass
        Implements IDocument

        Private ReadOnly _commandBars As CommandBarsClass

        Public Sub New(application As IApplication)
            _commandBars = New CommandBarsClass(application)
        End Sub

        Public ReadOnly Property CommandBars As ICommandBars Implements IDocument.CommandBars
            Get
                Return _commandBars
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The command bars of a document and the commands the application knows. Find looks for a
    ''' bar or a command by its UID value; a known command on no bar is created when noCreate is
    ''' False.
    ''' </summary>
    Public Class CommandBarsClass
        Implements ICommandBars

        Private ReadOnly _hook As Object
        Private ReadOnly _bars As New List(Of CommandBarClass)
        Private ReadOnly _commands As New Dictionary(Of String, ICommand)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _created As New List(Of String)

        Friend Sub New(hook As Object)
            _hook = hook
        End Sub

        ''' <summary>Makes a command known to the application under its UID value.</summary>
        Public Sub RegisterCommand(id As String, command As ICommand)
            _commands(id) = command
        End Sub

        ''' <summary>Creates a toolbar or menu with the given UID value.</summary>
        Public Function CreateBar(id As String, Optional visible As Boolean = True) As CommandBarClass
            Dim bar As New CommandBarClass(Me, id, visible)
            _bars.Add(bar)
            Return bar
        End Function

        Public Function Find(identifier As Object, Optional noRecurse As Boolean = False, Optional noCreate As Boolean = False) As ICommandItem Implements ICommandBars.Find
            Dim id As String = CStr(DirectCast(identifier, IUID).Value)
            For Each bar As CommandBarClass In _bars
                If String.Equals(bar.Id, id, StringComparison.OrdinalIgnoreCase) Then Return bar
            Next
            If Not noRecurse Then
                For Each bar As CommandBarClass In _bars
                    Dim item As CommandItemClass = bar.FindItem(id)
                    If item IsNot Nothing Then Return item
                Next
            End If
            If Not noCreate AndAlso _commands.ContainsKey(id) Then Return New CommandItemClass(id, CreateCommand(id))
            Return Nothing
        End Function

        ''' <summary>The registered command, created (OnCreate with the application) on first use.</summary>
        Friend Function CreateCommand(id As String) As ICommand
            If Not _commands.ContainsKey(id) Then Return Nothing
            If Not _created.Contains(id) Then
                _commands(id).OnCreate(_hook)
                _created.Add(id)
            End If
            Return _commands(id)
        End Function
    End Class

    ''' <summary>A toolbar, menu or context menu and its items.</summary>
    Public Class CommandBarClass
        Implements ICommandBar, ICommandItem

        Private ReadOnly _commandBars As CommandBarsClass
        Private _visible As Boolean

        Friend Sub New(commandBars As CommandBarsClass, id As String, visible As Boolean)
            _commandBars = commandBars
            Me.Id = id
            _visible = visible
        End Sub

        Public ReadOnly Property Id As String
        Public ReadOnly Property Items As New List(Of CommandItemClass)
        Public Property DockFlags As esriDockFlags
        Public Property Group As Boolean Implements ICommandItem.Group

        ''' <summary>Adds the command with this UID value at index (at the end when Nothing).</summary>
        Public Function Add(id As UID, Optional ByRef index As Object = Nothing) As ICommandItem Implements ICommandBar.Add
            Dim itemId As String = CStr(id.Value)
            Dim item As New CommandItemClass(itemId, _commandBars.CreateCommand(itemId))
            If index Is Nothing OrElse TypeOf index Is Reflection.Missing Then
                Items.Add(item)
            Else
                Items.Insert(CInt(index), item)
            End If
            Return item
        End Function

        Public ReadOnly Property Count As Integer Implements ICommandBar.Count
            Get
                Return Items.Count
            End Get
        End Property

        Public Function IsVisible() As Boolean Implements ICommandBar.IsVisible
            Return _visible
        End Function

        ''' <summary>Docking (or floating) shows the bar.</summary>
        Public Sub Dock(dockFlags As esriDockFlags, Optional ByRef referenceBar As Object = Nothing) Implements ICommandBar.Dock
            Me.DockFlags = dockFlags
            _visible = True
        End Sub

        ''' <summary>A bar runs no command of its own.</summary>
        Public Sub Execute() Implements ICommandItem.Execute
        End Sub

        Public ReadOnly Property Command As ICommand Implements ICommandItem.Command
            Get
                Return Nothing
            End Get
        End Property

        Friend Function FindItem(itemId As String) As CommandItemClass
            For Each item As CommandItemClass In Items
                If String.Equals(item.Id, itemId, StringComparison.OrdinalIgnoreCase) Then Return item
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>An item of a bar: its command runs on Execute when enabled.</summary>
    Public Class CommandItemClass
        Implements ICommandItem

        Private ReadOnly _command As ICommand

        Friend Sub New(id As String, command As ICommand)
            Me.Id = id
            _command = command
        End Sub

        Public ReadOnly Property Id As String
        Public Property Group As Boolean Implements ICommandItem.Group

        Public ReadOnly Property Command As ICommand Implements ICommandItem.Command
            Get
                Return _command
            End Get
        End Property

        Public Sub Execute() Implements ICommandItem.Execute
            If _command IsNot Nothing AndAlso _command.Enabled Then _command.OnClick()
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.CatalogUI

    ''' <summary>The ArcCatalog-like application.</summary>
    Public Class GxApplicationClass
        Inherits ESRI.ArcGIS.Framework.HostApplication
        Implements IGxApplication

        Private ReadOnly _document As ESRI.ArcGIS.Framework.DocumentClass

        Public Sub New()
            _document = New ESRI.ArcGIS.Framework.DocumentClass(Me)
        End Sub

        Public Overrides ReadOnly Property Document As ESRI.ArcGIS.Framework.IDocument
            Get
                Return _document
            End Get
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.ArcMapUI

    ''' <summary>The ArcMap-like application: its document and its display.</summary>
    Public Class MxApplicationClass
        Inherits ESRI.ArcGIS.Framework.HostApplication
        Implements IMxApplication2

        Private ReadOnly _document As MxDocumentClass
        Private ReadOnly _display As New ESRI.ArcGIS.Display.AppDisplayClass

        Public Sub New()
            _document = New MxDocumentClass(Me)
        End Sub

        Public Overrides ReadOnly Property Document As ESRI.ArcGIS.Framework.IDocument
            Get
                Return _document
            End Get
        End Property

        Public ReadOnly Property Display As ESRI.ArcGIS.Display.IAppDisplay Implements IMxApplication.Display
            Get
                Return _display
            End Get
        End Property
    End Class

End Namespace
