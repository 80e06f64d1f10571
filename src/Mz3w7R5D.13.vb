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
    ' The next adaptive slot dates run weekly after today or, when later, after the last
    ' scheduled workshop, so a proposed slot never replaces a booked one.
    Private Function d0AQs28(ByVal weeksAhead As Integer) As DateTime
        Dim lastDate As DateTime = If(workshopSchedule.Count > 0, workshopSchedule.Keys.Last(), DateTime.Today)
        Return If(lastDate > DateTime.Today, lastDate, DateTime.Today).AddDays(7 * weeksAhead)
    End Function

    ' Tells one supplier which of its materials are below the inventory threshold.
    Private Function t9W1Cjc(ByVal supplier As Supplier) As Task
        Dim lowMaterials As List(Of String) = supplier.MaterialsProvided.Where(Function(m) inventory.ContainsKey(m) AndAlso inventory(m) < inventoryThreshold).ToList()
        If lowMaterials.Count > 0 Then
            s8RSx62N("Supplier Engaged", $"Notified {supplier.Name} about low {String.Join(", ", lowMaterials)}")
        End If
        Return Task.CompletedTask
    End Function

    ' These Task helpers do their work on the calling (UI) thread and hand back a finished task,
    ' so the controls and lists are never touched from another thread.
    Private Function f2XNw1q(ByVal participant As Participant) As Task
        BoostInteraction(participant)
        Return Task.CompletedTask
    End Function

    Private Function g8E7Ctm(ByVal participant As Participant) As Task
        SendManagementFeedback(participant)
        Return Task.CompletedTask
    End Function

    Private Function Fj3g7J6(ByVal participant As Participant) As Task
        NurtureParticipant(participant)
        Return Task.CompletedTask
    End Function

    Private Function k8HCm7b(ByVal participant As Participant) As Task
        NotifyParticipant(participant)
        Return Task.CompletedTask
    End Function

    Private Function Kg61Lqj(ByVal workshopDate As DateTime) As Task
        CancelWorkshop(workshopDate)
        Return Task.CompletedTask
    End Function

    ' Premium rate: rises with occupancy, by up to 10% when the workshop is full.
    Private Function Bb98Dyg(ByVal price As Double) As Decimal
        Return CDec(price * (1 + GetOccupancyRate() * 0.1))
    End Function
End Class
