Imports System.IO

Namespace Net

    ''' <summary>
    ''' Appends a product's errors and notes to its log file in the user's local application data
    ''' folder, and shows errors in a message box when asked.
    ''' </summary>
    Public Class SolvofenLogging

        Private Shared ReadOnly _fileLock As New Object
        Private _productCode As SolvofenProductCode

        Public Sub New(productCode As SolvofenProductCode)
            _productCode = productCode
        End Sub

#Region "Public Methods"

        ''' <summary>
        ''' Appends the error with its stack trace to the log file and, when showMessage is True,
        ''' shows its message in a message box over owner.
        ''' </summary>
        Public Sub LogError(ex As Exception, owner As IWin32Window, showMessage As Boolean)
            If ex Is Nothing Then Exit Sub
            AppendLine(String.Concat("ERROR ", ex.ToString))
            If showMessage Then
                MessageBox.Show(owner, ex.Message, SolvofenProductInformation.GetProductName(_productCode), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Sub

        ''' <summary>
        ''' Appends a line to the log file.
        ''' </summary>
        Public Sub LogInfo(message As String)
            AppendLine(String.Concat("INFO ", message))
        End Sub

#End Region

#Region "Friend Properties"

        ''' <summary>
        ''' The product's log file: Zenlalia\[product name]\[product name].log under the local
        ''' application data folder.
        ''' </summary>
        Friend ReadOnly Property LogFileName As String
            Get
                Dim productName As String = SolvofenProductInformation.GetProductName(_productCode)
                Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Zenlalia", productName)
                Return Path.Combine(folder, productName & ".log")
            End Get
        End Property

#End Region

#Region "Private Methods"

        Private Sub AppendLine(text As String)
            Dim fileName As String = LogFileName
            SyncLock _fileLock
                Directory.CreateDirectory(Path.GetDirectoryName(fileName))
                File.AppendAllText(fileName, String.Concat(Now.ToString("yyyy-MM-dd HH:mm:ss"), " ", text, Environment.NewLine))
            End SyncLock
        End Sub

#End Region

    End Class

End Namespace
