' Holds the workshop window's analysis and automation routines: reports, recommendations, stock
' actions and capacity changes, each built from the same shared state (participants, inventory,
' templates, feedback, session logs and suppliers). The report functions put their text together
' in a StringBuilder, log the action and return the text without showing it. The Sub routines
' change that state or the controls, then show a notification and log the action. Stock changes
' are followed by UpdateInventoryDisplay so the list box matches the dictionary.
Imports System.Text

Partial Public Class MainWindow

    Private Sub RecommendTemplatesByPreference()
        ' A template qualifies if any of its themes contains any participant preference as a
        ' case-insensitive substring; for example, the preference "Art" matches the theme
        ' "Watercolor Art". Qualifying templates are listed with the largest capacity first.
        Dim guestCounts = participantList.GroupBy(Function(p) p.ThemePreference).ToDictionary(Function(g) g.Key, Function(g) g.Count())
        Dim recommendedTemplates = workshopTemplates.
            Where(Function(t) t.Value.Themes.Any(Function(theme) guestCounts.Any(Function(g) theme.IndexOf(g.Key, StringComparison.OrdinalIgnoreCase) >= 0))).
            OrderByDescending(Function(t) t.Value.MaxParticipants)
        ' The selector is emptied first, so templates that do not match are removed; if nothing
        ' matches, the selector is left empty.
        templateSelector.Items.Clear()
        recommendedTemplates.ToList().ForEach(Sub(t) templateSelector.Items.Add(t.Key))
        DisplayNotification("Template recommendations enhanced")
        LogActivity("Template Enhanced", "Updated template recommendations based on preferences")
    End Sub

    Private Function GenerateCostBenefitAnalysis() As String
        Dim analysis As New StringBuilder()
        analysis.AppendLine("Cost-Benefit Analysis")
        Dim revenue As Decimal = CalculateWorkshopRevenue()
        ' Cost adds each template's material cost times basePrice across every template, so net
        ' profit can come out negative.
        Dim cost As Decimal = workshopTemplates.Sum(Function(t) CalculateMaterialCost(t.Key) * basePrice)
        analysis.AppendLine($"Total Revenue: ${revenue:F2}")
        analysis.AppendLine($"Total Material Cost: ${cost:F2}")
        analysis.AppendLine($"Net Profit: ${revenue - cost:F2}")
        analysis.AppendLine($"Efficiency: {CalculateWorkshopEfficiency():F2}%")
        Dim result = analysis.ToString()
        LogActivity("Cost-Benefit", "Generated cost-benefit analysis")
        Return result
    End Function

    Private Sub AutomateInventoryReplenishment()
        ' The low materials are listed first, since the tasks change the inventory. Select is lazy,
        ' so no task starts until ToArray enumerates it in the next line. Each
        ' lambda captures its own kvp, so each task restocks a distinct material.
        Dim tasks = inventory.Where(Function(i) i.Value < inventoryThreshold).ToList().Select(Function(kvp) Task.Run(Sub() ReplenishMaterial(kvp.Key)))
        ' This blocks the caller until every restock finishes, so the display refresh below sees
        ' the final counts. With no low materials the array is empty and the wait returns at once;
        ' a failing task surfaces as an AggregateException.
        Task.WaitAll(tasks.ToArray())
        UpdateInventoryDisplay()
        DisplayNotification("Inventory replenishment automated")
    End Sub

    Private Function GenerateRiskAssessment() As String
        ' Each risk is one of two fixed levels. Overcapacity starts above 90% of capacity: with a
        ' capacity of 50, 46 participants count as overcapacity but 45 do not.
        Dim risks As New Dictionary(Of String, Double) From {
        {"Low Inventory", If(CheckInventoryLevels(), 0.1, 0.8)},
        {"Overcapacity", If(participantList.Count > maxParticipants * 0.9, 0.7, 0.2)},
        {"Low Feedback", If(feedbackRecords.Count < feedbackThreshold, 0.6, 0.1)}
    }
        Dim details As New StringBuilder()
        details.AppendLine("Workshop Risk Assessment")
        For Each risk In risks
            details.AppendLine($"{risk.Key}: {risk.Value:P0} risk")
        Next
        ' The overall figure is the plain mean of the three levels: 0.1, 0.7 and 0.1 average to
        ' 0.3 and print as 30 %.
        details.AppendLine($"Overall Risk: {risks.Values.Average():P0}")
        Dim result = details.ToString()
        LogActivity("Risk Assessed", "Generated risk assessment")
        Return result
    End Function

    Private Sub RewardTopParticipants()
        ' OrderByDescending is stable, so on tied scores the participant who comes earlier in the
        ' list ranks higher.
        Dim participantRewards = participantList.Select(Function(p) New With {.Participant = p, .Score = CalculateEngagementScore(p)}).OrderByDescending(Function(p) p.Score)
        ' With fewer than three participants the list is shorter, and the log reports the actual
        ' count.
        Dim topParticipants = participantRewards.Take(3).ToList()
        topParticipants.ForEach(Sub(p) SetParticipantStatus(p.Participant.ID, "VIP Notified"))
        DisplayNotification("Gamification implemented for top participants")
        LogActivity("Gamification", $"Rewarded top {topParticipants.Count} participants")
    End Sub

    Private Function SimulateWorkshopOutcome() As String
        Dim rnd As New Random()
        Dim simulatedAttendance = PredictFutureAttendance()
        ' rnd.Next(3, 6) yields 3, 4 or 5, so the average falls between 3 and 5 and changes from
        ' call to call. A predicted attendance of zero makes the range empty, and Average then
        ' throws.
        Dim simulatedFeedback = Enumerable.Range(1, simulatedAttendance).Average(Function(i) rnd.Next(3, 6))
        Dim simulation As New StringBuilder()
        simulation.AppendLine("Workshop Outcome Simulation")
        simulation.AppendLine($"Predicted Participants: {simulatedAttendance}")
        simulation.AppendLine($"Expected Feedback: {simulatedFeedback:F2}/5")
        ' The forecast is attendance times basePrice: 20 participants at 45 give 900.00.
        simulation.AppendLine($"Revenue Forecast: ${simulatedAttendance * basePrice:F2}")
        Dim result = simulation.ToString()
        LogActivity("Outcome Simulated", "Generated workshop outcome simulation")
        Return result
    End Function

    Private Sub SegmentParticipantsByPayment()
        ' Grouping uses the default case-sensitive string comparison, so only a status of exactly
        ' "Paid" is matched.
        Dim categorized = participantList.GroupBy(Function(p) p.Status).ToDictionary(Function(g) g.Key, Function(g) g.ToList())
        Dim paidParticipants As List(Of Participant) = Nothing
        If categorized.TryGetValue("Paid", paidParticipants) Then
            ' This sets the property directly and does not go through SetParticipantStatus, which
            ' the reward routine uses.
            paidParticipants.ForEach(Sub(p) p.Status = "VIP Notified")
        End If
        DisplayNotification("Participants segmented and prioritized")
        LogActivity("Segmentation", "Segmented participants by payment status")
    End Sub

    Private Function GeneratePerformanceRatioReport() As String
        Dim metrics As New StringBuilder()
        metrics.AppendLine("Workshop Performance Metrics")
        ' The lambdas run only when the loop invokes them, so each ratio reflects the counts at
        ' that moment. P2 multiplies by 100: 30 participants out of 50 print as 60.00 %.
        Dim metricDict As New Dictionary(Of String, Func(Of Double)) From {
            {"Participant Retention", Function() participantList.Count / CDbl(maxParticipants)},
            {"Feedback Quality", Function() feedbackRecords.Count / CDbl(feedbackThreshold)},
            {"Schedule Density", Function() sessionLogs.Count / (maxParticipants * 10)}
        }
        For Each metric In metricDict
            metrics.AppendLine($"{metric.Key}: {metric.Value.Invoke():P2}")
        Next
        Dim result = metrics.ToString()
        LogActivity("Metrics Generated", "Generated performance metrics")
        Return result
    End Function

    Private Sub EnhanceUiAccessibility()
        ' The array is typed Object, so the property assignments below are bound at run time
        ' against each control's actual type.
        Dim controls As Object() = {participantGrid, inventoryListBox, themeComboBox, feedbackTextBox, materialOrderButton, templateSelector, logDisplay}
        Dim controlList = controls.ToList()
        controlList.ForEach(Sub(c)
                                c.BackColor = Color.FromArgb(240, 240, 240)
                                ' The accessible name uses each control's runtime class name, so
                                ' two controls of the same class get the same name.
                                c.AccessibleName = $"{c.GetType().Name} Interface"
                                c.AccessibleDescription = $"Primary interface element for workshop system"
                            End Sub)
        DisplayNotification("UI accessibility enhanced")
        LogActivity("UI Enhanced", "Improved UI for better accessibility")
    End Sub

    Private Function CalculateMaterialAllocation() As Dictionary(Of String, Integer)
        Dim allocation As New Dictionary(Of String, Integer)
        Dim participantCount = participantList.Count
        For Each mat In inventory.Keys
            ' Every material gets the same amount: the integer half of the participant count, but
            ' never less than the threshold. With 25 participants and a threshold of 10, 25 \ 2 =
            ' 12, so each material gets 12.
            allocation.Add(mat, Math.Max(inventoryThreshold, participantCount \ 2))
        Next
        LogActivity("Allocation Optimized", "Optimized material allocation")
        Return allocation
    End Function

    Private Sub GenerateCustomWorkshopPlan()
        Dim plan As New StringBuilder()
        plan.AppendLine("Custom Workshop Plan")
        plan.AppendLine($"Theme: {workshopTheme}")
        ' Only the two smallest templates by capacity are written, or fewer if fewer exist. The
        ' plan text goes only to the activity log.
        workshopTemplates.OrderBy(Function(c) c.Value.MaxParticipants).Take(2).ToList().ForEach(Sub(t)
                                                                                                     plan.AppendLine($"Template: {t.Key}")
                                                                                                     plan.AppendLine($" Max Participants: {t.Value.MaxParticipants}")
                                                                                                     plan.AppendLine($" Typical Duration: {t.Value.EstimatedTimeMinutes}")
                                                                                                 End Sub)
        DisplayNotification("Custom workshop plan generated")
        LogActivity("Plan Generated", plan.ToString())
    End Sub

    Private Function GenerateSupplierReliabilityReport() As String
        ' The score is the supplier's Reliability value unchanged; P2 shows 0.935 as 93.50 %.
        Dim supplierStats = materialSuppliers.Select(Function(s) New With {.Supplier = s, .Score = s.Reliability})
        Dim report As New StringBuilder()
        report.AppendLine("Supplier Reliability Assessment")
        For Each stat In supplierStats.OrderByDescending(Function(s) s.Score)
            report.AppendLine($"{stat.Supplier.Name}: {stat.Score:P2}")
        Next
        Dim result = report.ToString()
        LogActivity("Reliability Assessed", "Generated supplier reliability report")
        Return result
    End Function

    Private Sub WeightFeedbackByRecency()
        ' Date.Today is midnight, so feedback dated 30 days ago at midnight gets weight 0.5. An
        ' entry later on that same day compares as later and keeps 1.0.
        feedbackRecords.ForEach(Sub(f) f.Weight = If(f.SubmissionDate <= Date.Today.AddDays(-30), 0.5, 1.0))
        DisplayNotification("Feedback weighted by recency")
        LogActivity("Feedback Weighted", "Applied weighting to feedback based on recency")
    End Sub

    Private Function GenerateEngagementTrendAnalysis() As String
        ' Grouping by .Date drops the time of day, so each calendar day appears once. Days with no
        ' logs do not appear at all.
        Dim trends = sessionLogs.GroupBy(Function(l) l.SessionDate.Date).
            Select(Function(g) New With {.Date = g.Key, .ActivityCount = g.Count()}).
            OrderBy(Function(d) d.Date)
        Dim report As New StringBuilder()
        report.AppendLine("Engagement Trend Analysis")
        trends.ToList().ForEach(Sub(t) report.AppendLine($"{t.Date:MM/dd/yyyy}: {t.ActivityCount} activities"))
        Dim result = report.ToString()
        LogActivity("Trend Generated", "Generated engagement trend analysis")
        Return result
    End Function

    Private Sub PrioritizeMaterialOrders()
        ' Keys are stock counts in ascending order, so the lowest-stocked material is handled
        ' first. Equal counts never compare as equal, so materials with the same stock all stay.
        Dim prioritizedOrders As New SortedList(Of Integer, String)(
        Comparer(Of Integer).Create(Function(a, b) If(a = b, 1, a.CompareTo(b))))
        For Each kvp In inventory
            prioritizedOrders.Add(kvp.Value, kvp.Key)
        Next
        For Each order In prioritizedOrders
            ' The supplier check does not depend on the material, so either every material gets 50
            ' more units or none does.
            If materialSuppliers.FirstOrDefault(Function(s) s.Available).SupplierID IsNot Nothing Then inventory(order.Value) += 50
        Next
        UpdateInventoryDisplay()
        DisplayNotification("Material orders prioritized")
        LogActivity("Orders Prioritized", "Prioritized material orders by urgency")
    End Sub

    Private Function SimulateInventoryStressTest() As String
        Dim stress = New StringBuilder()
        stress.AppendLine("Inventory Stress Test")
        ' The simulation works on a copy, so the real inventory is never changed.
        Dim original = inventory.ToDictionary(Function(kvp) kvp.Key, Function(kvp) kvp.Value)
        For cycle = 1 To 10
            For Each k In original.Keys.ToList()
                ' Counts are not floored at zero. After ten cycles each material is 80 lower; for
                ' example, 100 goes 92, 84, … down to 20.
                original(k) -= 8
            Next
            stress.AppendLine($"Cycle {cycle}: {String.Join(", ", original.Select(Function(kvp) $"{kvp.Key}:{kvp.Value}"))}")
        Next
        Dim result = stress.ToString()
        LogActivity("Stress Test", "Simulated inventory stress test")
        Return result
    End Function

    Private Sub AdjustCapacityByPopularity()
        ' The factor is 1 + 0.2 times the result of ComputeWorkshopPopularity. A result of 1 turns 50 into 60. CInt
        ' rounds halves to even, and the next line caps the value at twice the current capacity.
        Dim adjustedCapacity As Integer = CInt(maxParticipants * (1 + ComputeWorkshopPopularity() * 0.2))
        UpdateMaxParticipants(Math.Min(adjustedCapacity, maxParticipants * 2))
        ' This reads maxParticipants after the update, so the message shows the value
        ' UpdateMaxParticipants left.
        DisplayNotification($"Dynamic capacity adjusted to {maxParticipants}")
        LogActivity("Capacity Adjusted", $"Updated capacity to {maxParticipants}")
    End Sub

End Class
