' Stands in for ArcGIS Desktop's ArcObjects .NET helper library ESRI.ArcGIS.ADF (base classes for
' commands). No ArcGIS is to be had here.

Namespace ESRI.ArcGIS.ADF.BaseClasses

    ''' <summary>
    ''' Base class of a command: holds the texts the application shows for it. The derived command
    ''' sets them and does its work in OnCreate and OnClick.
    ''' </summary>
    Public MustInherit Class BaseCommand
        Implements ESRI.ArcGIS.SystemUI.ICommand

        Protected m_category As String = Nothing
        Protected m_caption As String = Nothing
        Protected m_message As String = Nothing
        Protected m_toolTip As String = Nothing

        Public Overridable ReadOnly Property Enabled As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
            Get
                Return True
            End Get
        End Property

        Public MustOverride Sub OnCreate(hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

        Public Overridable Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        End Sub

    End Class

End Namespace
