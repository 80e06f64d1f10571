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
    Private Sub EnhanceAutonomy(ByVal message As String)
        DisplayNotification(message)
    End Sub

    Private Sub OptimizePerformance(ByVal message As String)
        DisplayNotification(message)
    End Sub

    Private Sub BalanceInventory()
        PlaceMaterialOrder()
    End Sub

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

    Private Function SuppliersDiscuss(ByVal supplier As Supplier) As Task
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
        Return participantList.Count / maxParticipants
    End Function

    ' Called from parallel loops, so the write to the shared dictionary is locked.
    Private Sub AutoAdjustInventory(ByVal item As KeyValuePair(Of String, Integer))
        SyncLock inventory
            If item.Value < inventoryThreshold Then inventory(item.Key) = inventoryThreshold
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
End Class
