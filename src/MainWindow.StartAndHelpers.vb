Partial Public Class MainWindow
    Private supplyInsights As New List(Of String)
    Private usagePatternLines As New List(Of String)
    Private materialShareLines As New List(Of String)
    Private UserSuppliers As New List(Of Supplier)
    ' Days the supply forecast report covers.
    Private forecastHorizon As Integer = 7
    Private ReadOnly partsOrderLock As New Object

    Public Sub New()
        SetupWorkshopSession()
        InitializeUserInterface()
        AttachEventHandlers()
        LoadInitialInventory()
        ConfigureWorkshopTemplates()
    End Sub

    <STAThread>
    Public Shared Sub Main()
        Application.Run(New MainWindow().mainForm)
    End Sub

    ' Puts the data back as the start leaves it; ResetWorkshop reloads the default templates.
    ' SetupWorkshopSession adds the pricing tiers without clearing them, so they are cleared first.
    Private Sub ResetWorkshopData()
        pricingTiers.Clear()
        SetupWorkshopSession()
        LoadInitialInventory()
    End Sub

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
    Private Function GetAdaptiveSlotDate(ByVal weeksAhead As Integer) As DateTime
        Dim lastDate As DateTime = If(workshopSchedule.Count > 0, workshopSchedule.Keys.Last(), DateTime.Today)
        Return If(lastDate > DateTime.Today, lastDate, DateTime.Today).AddDays(7 * weeksAhead)
    End Function

    ' Tells one supplier which of its materials are below the inventory threshold.
    Private Function EngageSupplierAsync(ByVal supplier As Supplier) As Task
        Dim lowMaterials As List(Of String) = supplier.MaterialsProvided.Where(Function(m) inventory.ContainsKey(m) AndAlso inventory(m) < inventoryThreshold).ToList()
        If lowMaterials.Count > 0 Then
            LogActivity("Supplier Engaged", $"Notified {supplier.Name} about low {String.Join(", ", lowMaterials)}")
        End If
        Return Task.CompletedTask
    End Function

    ' These Task helpers do their work on the calling (UI) thread and hand back a finished task,
    ' so the controls and lists are never touched from another thread.
    Private Function BoostInteractionAsync(ByVal participant As Participant) As Task
        BoostInteraction(participant)
        Return Task.CompletedTask
    End Function

    Private Function SendManagementFeedbackAsync(ByVal participant As Participant) As Task
        SendManagementFeedback(participant)
        Return Task.CompletedTask
    End Function

    Private Function NurtureParticipantAsync(ByVal participant As Participant) As Task
        NurtureParticipant(participant)
        Return Task.CompletedTask
    End Function

    Private Function NotifyParticipantAsync(ByVal participant As Participant) As Task
        NotifyParticipant(participant)
        Return Task.CompletedTask
    End Function

    Private Function CancelWorkshopAsync(ByVal workshopDate As DateTime) As Task
        CancelWorkshop(workshopDate)
        Return Task.CompletedTask
    End Function

    ' Premium rate: rises with occupancy, by up to 10% when the workshop is full.
    Private Function CalculatePremiumRate(ByVal price As Double) As Decimal
        Return CDec(price * (1 + GetOccupancyRate() * 0.1))
    End Function

    ' How far a rating lies from the average of all feedback: 5 against an average of 3.5 gives 1.5.
    Private Function CalculateTrendScore(ByVal feedback As ParticipantFeedback) As Double
        Return feedback.Rating - feedbackRecords.Average(Function(f) f.Rating)
    End Function

    Private Function ValidateSupplier(ByVal supplier As Supplier) As Boolean
        Return ValidateEmail(supplier.ContactEmail)
    End Function

    ' Runs on a pool thread for each supplier, so it takes the inventory lock and shows nothing.
    ' Like PlaceMaterialOrder, it adds 50 units of each material the supplier provides that is low.
    Private Sub OptimizeSupplier(ByVal supplier As Supplier)
        SyncLock inventory
            For Each material In supplier.MaterialsProvided.Where(Function(m) inventory.ContainsKey(m) AndAlso inventory(m) < inventoryThreshold)
                inventory(material) += 50
            Next
        End SyncLock
    End Sub

    Private Function OptimizeSupplierAsync(ByVal supplier As Supplier) As Task
        Return Task.Run(Sub() OptimizeSupplier(supplier))
    End Function

    ' The share of stocked materials that some template uses, so stock no template needs lowers it.
    Private Function CalculateInventoryEfficiency() As Decimal
        Return CDec(inventory.Keys.Where(Function(m) workshopTemplates.Values.Any(Function(t) t.Materials.Contains(m))).Count / Math.Max(1, inventory.Count))
    End Function

    Private Sub UpdateSchedule(ByVal slotDate As DateTime, ByVal status As String)
        workshopSchedule(slotDate) = status
    End Sub

    Private Function UpdateScheduleAsync(ByVal slotDate As DateTime, ByVal status As String) As Task
        Return Task.Run(Sub() UpdateSchedule(slotDate, status))
    End Function

    ' The tip is set when the pointer enters, so it shows the control's text at that moment.
    Private Sub EnableDynamicTooltips(ByVal ctrl As Control)
        Dim tip As New ToolTip
        AddHandler ctrl.MouseEnter, Sub(sender, e) tip.SetToolTip(ctrl, ctrl.Text)
    End Sub

    ' A day with a scheduled workshop counts the registrations against capacity; any other day gives 0.
    Private Function EstimateParticipantEngagement(ByVal dayOffset As Integer) As Double
        Dim day = DateTime.Today.AddDays(dayOffset)
        If Not workshopSchedule.Keys.Any(Function(d) d.Date = day) Then Return 0
        Return GetOccupancyRate()
    End Function

    ' Called from parallel loops, so the write to the shared dictionary is locked.
    Private Sub AutoAdjustInventory(ByVal item As KeyValuePair(Of String, Integer))
        SyncLock inventory
            If IsBelowThreshold(item) Then inventory(item.Key) = inventoryThreshold
        End SyncLock
    End Sub

    ' Runs on a pool thread, so the notice and the log entry are written on the UI thread.
    Private Sub SendFollowUpSurvey(ByVal participant As Participant)
        mainForm.BeginInvoke(Sub()
                                 DisplayNotification(String.Format("Follow-up survey sent to {0}", participant.Email))
                                 LogActivity("Survey Sent", String.Format("Follow-up survey sent to {0}", participant.Name))
                             End Sub)
    End Sub

    ' The share of the offered themes that registered participants prefer: 2 of 4 gives 0.5.
    Private Function CalculateCurrentDiversityFactor() As Decimal
        Return CDec(participantList.Select(Function(p) p.ThemePreference).Distinct().Count / GetAvailableThemes().Count)
    End Function

    ' Raises a tier's price by a tenth of the diversity factor: 49.99 at 0.5 gives 52.49.
    Private Function CalculateDiversityFactor(ByVal tier As String, ByVal price As Decimal) As Decimal
        Return Math.Round(price * (1 + CalculateCurrentDiversityFactor() * 0.1D), 2)
    End Function

    ' The share of suppliers that provide the material.
    Private Function GetSustainabilityScore(ByVal material As String) As Double
        Return materialSuppliers.Where(Function(s) s.MaterialsProvided.Contains(material)).Count / Math.Max(1, materialSuppliers.Count)
    End Function

    ' Called from pool threads, so the log entry is written on the UI thread.
    Private Sub HighlightFeedback(ByVal feedback As ParticipantFeedback)
        mainForm.BeginInvoke(Sub() LogActivity("Feedback Highlighted", String.Format("{0} rated {1}/5: {2}", feedback.ParticipantID, feedback.Rating, feedback.Comments)))
    End Sub

    ' Templates are named after themes, so the priority is how many participants prefer that theme.
    Private Function DeterminePriority(ByVal template As WorkshopTemplate) As Integer
        Return participantList.Where(Function(p) p.ThemePreference = template.TemplateName).Count
    End Function

    Private Function PredictUsageTrend(ByVal material As String) As Object
        ' Each participant uses the material once per template that lists it, at every workshop
        ' scheduled in the next 30 days; the total is spread over those 30 days.
        Dim perWorkshop = workshopTemplates.Values.Where(Function(t) t.Materials.Contains(material)).Count * participantList.Count
        Dim upcoming = workshopSchedule.Keys.Where(Function(d) d >= Date.Today AndAlso d < Date.Today.AddDays(30)).Count
        Return New With {.Material = material, .Trend = perWorkshop * upcoming / 30.0}
    End Function

    Private Function PredictInteractionSurge(ByVal day As Integer) As Object
        ' The daily log activity of the past week, grown by the engagement index for each day
        ' ahead.
        Dim dailyInteractions = sessionLogs.Where(Function(l) l.SessionDate > Date.Now.AddDays(-7)).Count / 7.0
        Return New With {.Day = Date.Today.AddDays(day), .Surge = dailyInteractions * (1 + CalculateEngagementIndex() * day)}
    End Function

    Private Function CalculateDynamicPrice(ByVal tier As String) As Decimal
        ' The tier's current price rises with the share of places taken, by 15% when full.
        Return pricingTiers(tier) * CDec(1 + GetOccupancyRate() * 0.15)
    End Function

    Private Function GetMaterialSustainabilityIndex() As Double
        ' The share of materials stocked above the threshold.
        Return inventory.Values.Where(Function(v) v > inventoryThreshold).Count / inventory.Count
    End Function

    Private Function ProjectEcoScore(ByVal item As KeyValuePair(Of String, Integer)) As Object
        Return New With {.Material = item.Key, .EcoScore = ApplyGrowthFactor(item.Value * 0.08)}
    End Function

    Private Sub SendParticipantConfirmation(ByVal participantID As String)
        Dim participant = participantList.FirstOrDefault(Function(p) p.ID = participantID)
        If participant.ID IsNot Nothing Then SendWorkshopConfirmation(participant.Name)
    End Sub

    Private Sub LogParticipantRank(ByVal participantID As String)
        ' Participants are ranked by their average feedback rating, highest first. One without
        ' feedback has no rank, so nothing is logged for them.
        Dim ranking As List(Of String) = feedbackRecords.GroupBy(Function(f) f.ParticipantID) _
            .OrderByDescending(Function(g) g.Average(Function(f) f.Rating)) _
            .Select(Function(g) g.Key).ToList()
        Dim rank As Integer = ranking.IndexOf(participantID) + 1
        If rank > 0 Then
            LogActivity("Participant Rank", String.Format("Participant {0} ranks {1} of {2} by average rating", participantID, rank, ranking.Count))
        End If
    End Sub
End Class
