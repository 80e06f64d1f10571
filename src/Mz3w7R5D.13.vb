Partial Public Class Mz3w7R5D
    Public Sub New()
        SetupWorkshopSession()
        InitializeUserInterface()
        AttachEventHandlers()
        LoadInitialInventory()
        ConfigureWorkshopTemplates()
    End Sub

    <STAThread>
    Public Shared Sub Main()
        Application.Run(New Mz3w7R5D().mainForm)
    End Sub

    Private Sub s8RSx62N(ByVal activity As String, ByVal details As String)
        LogActivity(activity, details)
    End Sub

    Private Sub LogAction(ByVal activity As String, Optional ByVal details As String = "")
        LogActivity(activity, details)
    End Sub

    Private Sub Es75TwJc(ByVal message As String)
        DisplayNotification(message)
    End Sub

    Private Sub So4r7T5R()
        UpdateInventoryDisplay()
    End Sub

    Private Function b3HZj5o() As Double
        Return CalculateEngagementIndex()
    End Function

    Private Function o9KRk3g7() As List(Of String)
        Return GetAvailableThemes()
    End Function
End Class
