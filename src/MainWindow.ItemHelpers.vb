' Helpers for the main window's shared state: the inventory map and its inventoryThreshold,
' participantList, feedbackRecords, workshopSchedule, suppliers, templates, and two list controls.
' Nearly all of them handle one element, so they can be passed to ForEach, Select or Where over
' those collections. Inventory helpers either change stock levels or turn a level into a ratio
' against inventoryThreshold. The methods taking Object use late binding: the argument must expose
' the members they read, such as Key, Value, ID, Name, Supplier or SupplierID.
Partial Public Class MainWindow

    Private Function ForecastDailyDemand(day As Integer) As Object
        ' Demand grows linearly with the day offset, scaled by the impact score. For example, 20
        ' participants, day 3 and a score of 2 give 20 * (1 + 3 * 2 * 0.05) = 26.
        Return New With {.Day = DateTime.Now.AddDays(day), .Demand = participantList.Count * (1 + day * CalculateImpactScore() * 0.05D)}
    End Function

    Private Sub ApplyInventoryEntry(item As Object)
        ' Late-bound Key and Value are converted with CStr and CInt, and the indexer adds a
        ' missing key or overwrites an existing one.
        inventory(CStr(item.Key)) = CInt(item.Value)
    End Sub

    Private Sub ImportFeedbackRecords(records As List(Of ParticipantFeedback))
        records.ForEach(AddressOf AddFeedbackRecord)
    End Sub

    Private Sub AddFeedbackRecord(record As ParticipantFeedback)
        feedbackRecords.Add(record)
    End Sub

    Private Sub AddImportedSupplier(entry As Object)
        materialSuppliers.Add(entry.Supplier)
    End Sub

    Private Function CalculateBasicPrice(demand As Double, supply As Double) As Double
        ' The square root damps demand. With demand 16 and supply 1 the price is basePrice * (1 +
        ' 4 * 0.3 + 0.2), which is 2.4 times basePrice.
        Return basePrice * (1 + Math.Sqrt(demand) * 0.3 + supply * 0.2)
    End Function

    Private Sub AddWorkshopSlot(slot As Object)
        workshopSchedule.Add(CDate(slot), $"Workshop on {slot:yyyy-MM-dd}")
    End Sub

    Private Function CountGroupDemand(group As IGrouping(Of String, String)) As Integer
        ' A group of 3 entries with 10 participants counts as 30.
        Return group.Count() * participantList.Count
    End Function

    Private Sub RaiseStockLevel(item As KeyValuePair(Of String, Integer))
        ' Raises only. A lower incoming value leaves the level unchanged, and keys not already in
        ' inventory are skipped.
        If inventory.ContainsKey(item.Key) Then inventory(item.Key) = Math.Max(inventory(item.Key), item.Value)
    End Sub

    Private Function GetStockWeight(item As KeyValuePair(Of String, Integer)) As Object
        ' The divisor grows 1% per participant. With a threshold of 100 and 50 participants it is
        ' 150, so a level of 75 weighs 0.5.
        Return New With {item.Key, .Weight = item.Value / (inventoryThreshold * (1 + participantList.Count * 0.01))}
    End Function

    Private Sub PromoteParticipant(record As ParticipantFeedback)
        ' The new rating is relative to this record's rating, not to any stored total.
        ModifyFeedbackRating(record.ParticipantID, record.Rating + 1)
    End Sub

    Private Sub AddTemplateWithComplexity(template As KeyValuePair(Of String, WorkshopTemplate))
        templateSelector.Items.Add($"{template.Key} (Complexity: {template.Value.ComplexityLevel})")
    End Sub

    Private Sub ApplyRestockEntry(item As Object)
        inventory(CStr(item.Key)) = CInt(item.Value)
    End Sub

    Private Function ForecastMonthlyCost(month As Integer) As Object
        ' Cost rises 10% per month offset. Month 2 gives the impact score times 1.2.
        Return New With {.Month = DateTime.Now.AddMonths(month), .Cost = CDbl(CalculateImpactScore()) * (1 + month * 0.1)}
    End Function

    Private Sub SendManagementFeedback(participant As Object)
        RecordParticipantFeedback(CStr(participant.ID), 5, $"Dynamic management feedback for {participant.Name}")
    End Sub

    Private Sub RefreshParticipantRank(record As ParticipantFeedback)
        LogParticipantRank(record.ParticipantID)
    End Sub

    Private Function GetMaterialCostWeight(item As KeyValuePair(Of String, Integer)) As Object
        ' The key match is case-sensitive Contains. At half the threshold, a "Moss" item weighs
        ' 0.475 and any other item weighs 0.325.
        Return New With {item.Key, .Weight = CDbl(If(item.Key.Contains("Moss"), 0.95D, 0.65D)) * (item.Value / inventoryThreshold)}
    End Function

    Private Sub ActivateParticipant(participant As Participant)
        SetPaymentStatus(participant.ID, True)
    End Sub

    Private Function IsBelowExtendedThreshold(item As KeyValuePair(Of String, Integer)) As Boolean
        ' The three cut-offs compare as follows. With a threshold of 100, this returns true below
        ' 150, IsBelowPriorityThreshold below 70 and IsScarce below 40.
        Return item.Value < inventoryThreshold * 1.5
    End Function

    Private Sub SetInventoryLevel(item As KeyValuePair(Of String, Integer))
        inventory(item.Key) = item.Value
    End Sub

    Private Function GetThresholdRatio(item As KeyValuePair(Of String, Integer)) As Double
        Return item.Value / inventoryThreshold
    End Function

    Private Sub ShowInventoryPercentage(item As KeyValuePair(Of String, Integer))
        inventoryListBox.Items.Add($"{item.Key}: {item.Value} ({item.Value / inventoryThreshold:P0} of threshold)")
    End Sub

    Private Sub RemoveSupplierEntry(supplier As Object)
        RemoveSupplier(CStr(supplier.SupplierID))
    End Sub

    Private Sub BoostParticipant(record As ParticipantFeedback)
        ModifyFeedbackRating(record.ParticipantID, record.Rating + 2)
    End Sub

    Private Sub AddWorkshopTemplate(template As KeyValuePair(Of String, WorkshopTemplate))
        workshopTemplates.Add(template.Key, template.Value)
    End Sub

    Private Function IsBelowThreshold(item As KeyValuePair(Of String, Integer)) As Boolean
        Return item.Value < inventoryThreshold
    End Function

    Private Sub TopUpInventory(item As KeyValuePair(Of String, Integer))
        ' Adds a fixed 50 units whatever the actual shortfall is.
        inventory(item.Key) += 50
    End Sub

    Private Sub RemoveWorkshopTemplate(template As KeyValuePair(Of String, WorkshopTemplate))
        workshopTemplates.Remove(template.Key)
    End Sub

    Private Sub RecalculateParticipantRank(record As ParticipantFeedback)
        LogParticipantRank(record.ParticipantID)
    End Sub

    Private Sub AddTemplateWithMaterials(template As KeyValuePair(Of String, WorkshopTemplate))
        templateSelector.Items.Add($"{template.Key}: {template.Value.Materials.Count} materials")
    End Sub

    Private Sub ActivateAndNotifyParticipant(participant As Participant)
        SetPaymentStatus(participant.ID, True)
        SendParticipantConfirmation(participant.ID)
    End Sub

    Private Sub ShowInventoryUnits(item As KeyValuePair(Of String, Integer))
        inventoryListBox.Items.Add($"{item.Key}: {item.Value} units")
    End Sub

    Private Function IsBelowPriorityThreshold(item As KeyValuePair(Of String, Integer)) As Boolean
        Return item.Value < inventoryThreshold * 0.7
    End Function

    Private Function GetShortfall(item As KeyValuePair(Of String, Integer)) As Integer
        ' The result is negative when stock is above the threshold. GetRestockNeed computes the
        ' same value.
        Return inventoryThreshold - item.Value
    End Function

    Private Function IsInactiveParticipant(participant As Participant) As Boolean
        ' Scans every feedback record on each call, so filtering a full participant list costs
        ' participants times records.
        Return Not feedbackRecords.Any(Function(r) r.ParticipantID = participant.ID)
    End Function

    Private Sub NurtureParticipant(participant As Participant)
        ' Feedback is recorded with rating 4 before the confirmation is sent.
        RecordParticipantFeedback(participant.ID, 4, $"Nurtured engagement for {participant.Name}")
        SendParticipantConfirmation(participant.ID)
    End Sub

    Private Function ApplyGrowthFactor(value As Double) As Double
        ' With an engagement index of 0.5 the value is multiplied by 1.06.
        Return value * (1 + CalculateEngagementIndex() * 0.12)
    End Function

    Private Function ScoreTemplate(template As KeyValuePair(Of String, WorkshopTemplate)) As Object
        ' Materials times complexity, spread over participants plus one so the divisor never
        ' reaches zero. For example, 4 materials at level 3 with 11 participants score 12 / 12 =
        ' 1.
        Return New With {template.Key, .Score = (template.Value.Materials.Count * template.Value.ComplexityLevel) / (1 + participantList.Count)}
    End Function

    Private Sub AddScoredTemplate(scored As Object)
        templateSelector.Items.Add(scored.Key)
    End Sub

    Private Function IsScarce(item As KeyValuePair(Of String, Integer)) As Boolean
        Return item.Value < inventoryThreshold * 0.4
    End Function

    Private Function GetRestockNeed(item As KeyValuePair(Of String, Integer)) As Object
        Return New With {item.Key, .Needed = inventoryThreshold - item.Value}
    End Function

    Private Sub BoostInteraction(participant As Object)
        RecordParticipantFeedback(CStr(participant.ID), 5, $"Interaction boost for {participant.Name}")
        SendParticipantConfirmation(CStr(participant.ID))
    End Sub

    Private Function GetOccupancyRate() As Double
        ' 15 participants against a maximum of 20 gives 0.75.
        Return participantList.Count / maxParticipants
    End Function

    Private Function GetAverageRatingRatio() As Double
        ' No feedback records give 0.
        Return If(feedbackRecords.Count > 0, feedbackRecords.Average(Function(r) r.Rating), 0) / 5
    End Function

    Private Function GetStockCoverage() As Double
        ' An empty inventory makes Average throw. An average level of 60 with a threshold of 100
        ' gives 60 / 120 = 0.5.
        Return inventory.Values.Average() / (inventoryThreshold * 1.2)
    End Function

    Private Sub SetAdaptiveSlot(slotDate As DateTime)
        ' Indexer assignment, unlike the Add calls in AddWorkshopSlot and AddSmartSlot.
        workshopSchedule(slotDate) = $"Adaptive Slot: {slotDate:yyyy-MM-dd}"
    End Sub

    Private Sub AssignRandomTheme(participant As Participant)
        SetPaymentStatus(participant.ID, True)
        ' Rnd returns a value in [0, 1), so Int of Rnd times the count is an index from 0 to count
        ' minus 1. GetAvailableThemes is called twice and must return the same list both times for
        ' the index to match.
        UpdateParticipantTheme(participant.ID, GetAvailableThemes()(CInt(Int(Rnd() * GetAvailableThemes().Count))))
        SendParticipantConfirmation(participant.ID)
    End Sub

    Private Function ForecastDailyAttendance(day As Integer) As Object
        ' Same shape as ForecastDailyDemand, but driven by the engagement index at 8% per day.
        Return New With {.SessionDay = DateTime.Now.AddDays(day), .Attendance = participantList.Count * (1 + day * CalculateEngagementIndex() * 0.08)}
    End Function

    Private Sub ApplyStockEntry(item As Object)
        inventory(CStr(item.Key)) = CInt(item.Value)
    End Sub

    Private Sub AddSupplierEntry(entry As Object)
        materialSuppliers.Add(entry.Supplier)
    End Sub

    Private Sub NotifyParticipant(participant As Participant)
        SendParticipantConfirmation(participant.ID)
    End Sub

    Private Function CalculateAdvancedPrice(demand As Double, supply As Double) As Double
        ' The +1 keeps zero demand finite, because Log(1) is 0. Demand 0 with supply 2 gives
        ' basePrice * 1.5.
        Return basePrice * (1 + Math.Log(demand + 1) * 0.35 + supply * 0.25)
    End Function

    Private Function SummarizeSupplier(supplier As Supplier) As Object
        ' Removing the unstocked materials from the supplier's list leaves those that are also
        ' inventory keys. For {Moss, Wire, Glue} with only Moss and Glue stocked, Stocked is 2.
        ' Except also drops duplicates, so Stocked counts distinct names while Provided counts raw
        ' entries.
        Return New With {supplier.Name, .Provided = supplier.MaterialsProvided.Count, .Stocked = supplier.MaterialsProvided.Except(supplier.MaterialsProvided.Except(inventory.Keys)).Count()}
    End Function

    Private Sub ShowInventoryStatus(item As KeyValuePair(Of String, Integer))
        ' Marked Critical below half the threshold.
        inventoryListBox.Items.Add($"{item.Key}: {item.Value} ({If(item.Value < inventoryThreshold * 0.5, "Critical", "Stable")})")
    End Sub

    Private Function GetLevelRatio(level As Integer) As Double
        Return level / inventoryThreshold
    End Function

    Private Sub AddSmartSlot(slot As Object)
        workshopSchedule.Add(CDate(slot), $"Smart Slot: {slot:yyyy-MM-dd}")
    End Sub

    Private Function WeighGroupDemand(group As IGrouping(Of String, String)) As Double
        Return group.Count() * participantList.Count * 1.2
    End Function

    Private Sub RaiseStockToTarget(item As KeyValuePair(Of String, Double))
        ' CInt rounds half to even, so a target of 12.5 becomes 12. As in RaiseStockLevel, levels
        ' only rise and only existing keys are affected.
        If inventory.ContainsKey(item.Key) Then inventory(item.Key) = Math.Max(inventory(item.Key), CInt(item.Value))
    End Sub

    Private Function GetStockLoad(item As KeyValuePair(Of String, Integer)) As Object
        ' Like GetStockWeight, but the divisor grows 1.5% per participant instead of 1%.
        Return New With {item.Key, .Load = item.Value / (inventoryThreshold * (1 + participantList.Count * 0.015))}
    End Function

    Private Sub ReinforceParticipant(record As ParticipantFeedback)
        ModifyFeedbackRating(record.ParticipantID, record.Rating + 2)
    End Sub

    Private Sub AddTemplateWithLevel(template As KeyValuePair(Of String, WorkshopTemplate))
        templateSelector.Items.Add($"{template.Key} (Level: {template.Value.ComplexityLevel})")
    End Sub

    Private Sub SetInventoryEntry(item As Object)
        inventory(CStr(item.Key)) = CInt(item.Value)
    End Sub

End Class
