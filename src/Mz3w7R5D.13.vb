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
    Private Sub LogSession(ByVal activity As String, ByVal details As String)
        LogActivity(activity, details)
    End Sub

    Private Sub LogChange(ByVal activity As String)
        LogActivity(activity, "")
    End Sub

    Private ReadOnly partsOrderLock As New Object

    ' Called from pool threads at the same time, so the log list is only touched under the lock.
    Private Sub LogParts(ByVal material As String, ByVal quantity As Integer)
        SyncLock partsOrderLock
            LogActivity("Parts Ordered", $"Ordered {quantity} units of {material}")
        End SyncLock
    End Sub

    Private Sub ReplenishMaterial(ByVal material As String)
        inventory(material) += 50
        LogParts(material, 50)
    End Sub

    Private Function CalculateEngagementScore(ByVal participant As Participant) As Double
        ' Each feedback entry adds its rating, so more and better-rated feedback scores higher.
        Return feedbackRecords.Where(Function(f) f.ParticipantID = participant.ID).Sum(Function(f) f.Rating)
    End Function

    Private Function GetParticipantBreakdown() As String
        Return String.Join(vbCrLf, participantList.GroupBy(Function(p) p.ThemePreference).Select(Function(g) $" - {g.Key}: {g.Count()}"))
    End Function

    ' Participant is a structure, so the list entry is replaced by an updated copy.
    Private Sub SetParticipantStatus(ByVal participantID As String, ByVal status As String)
        Dim index = participantList.FindIndex(Function(p) p.ID = participantID)
        Dim participant = participantList(index)
        participant.Status = status
        participantList(index) = participant
    End Sub
End Class
