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

    Private Sub LogWorkshopHistory(ByVal activity As String, ByVal details As String)
        LogActivity(activity, details)
    End Sub

    Private Sub t4B7WjPe()
        RefreshParticipantDisplay()
    End Sub

    Private Sub LogParticipantChange()
        RefreshParticipantDisplay()
    End Sub

    Private Function CheckInventory() As Boolean
        Return CheckInventoryLevels()
    End Function

    ' Puts the data back as the start leaves it; ResetWorkshop reloads the default templates.
    ' SetupWorkshopSession adds the pricing tiers without clearing them, so they are cleared first.
    Private Sub y8Z7PmSk()
        pricingTiers.Clear()
        SetupWorkshopSession()
        LoadInitialInventory()
    End Sub
End Class
