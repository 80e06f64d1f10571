' Builds short text reports from the window's shared collections (inventory, workshopTemplates,
' participantList, feedbackRecords, materialSuppliers) and runs bulk adjustments that change those
' collections or the participant grid. Every report function fills a StringBuilder, turns it into
' a string, logs an activity entry and only then returns the string, leaving display to the
' caller. Every adjusting Sub ends by showing a notification and then logging an activity entry.
' Several Subs start one async task per item and block the calling thread with Task.WaitAll until
' all of them finish. No method here calls another method defined in this file, so they can run in
' any order.
Partial Public Class MainWindow

	' Generate material diversity report
	Private Function GenerateMaterialDiversityReport() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Material Diversity Report")
		' Total counts inventory entries, while Unique flattens every template's materials and
		' drops duplicates, so templates holding {A, B} and {B, C} report 3 unique materials.
		report.AppendLine($"Total Materials: {inventory.Count}")
		report.AppendLine($"Unique Materials: {workshopTemplates.Values.SelectMany(Function(t) t.Materials).Distinct().Count()}")
		Dim result As String = report.ToString()
		LogActivity("Diversity Reported", "Generated material diversity report")
		Return result
	End Function

	' Adapt workshop scheduling
	Private Sub AdaptWorkshopScheduling()
		' Range(1, 3) yields 1, 2 and 3, so GetAdaptiveSlotDate runs three times. The query only runs when
		' ToList enumerates it.
		Dim adaptedDates As IEnumerable(Of DateTime) = Enumerable.Range(1, 3).Select(Function(i) GetAdaptiveSlotDate(i))
		' ToList runs the deferred query once, and Select keeps order, so SetAdaptiveSlot receives
		' the dates for 1, 2 and 3 in that order.
		adaptedDates.ToList().ForEach(Sub(dt) SetAdaptiveSlot(dt))
		DisplayNotification("Adaptive scheduling implemented")
		LogActivity("Scheduling Adapted", "Applied adaptive scheduling")
	End Sub

	' Generate participant impact report
	Private Function GenerateParticipantImpactReport() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Participant Impact Report")
		report.AppendLine($"Total Participants: {participantList.Count}")
		report.AppendLine($"Feedback Contributors: {feedbackRecords.Count}")
		Dim result As String = report.ToString()
		LogActivity("Impact Reported", "Generated participant impact report")
		Return result
	End Function

	' Implement smart UI
	Private Sub ImplementSmartUi()
		' The switch is strictly above 10, so exactly 10 participants still get the expanded
		' layout.
		Dim rowMode As String = If(participantList.Count > 10, "Compact", "Expanded")
		' Compact mode sets the row template height to 20 and expanded mode sets it to 30.
		participantGrid.RowTemplate.Height = If(rowMode = "Compact", 20, 30)
		DisplayNotification("Smart UI implemented")
		LogActivity("UI Smart", "Applied smart UI adjustments")
	End Sub

	' Generate workshop satisfaction report
	Private Function GenerateWorkshopSatisfactionReport() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Workshop Satisfaction Report")
		' No feedback prints as 0.00/5. Ratings of 4, 5 and
		' 5 print as 4.67/5.
		report.AppendLine($"Average Feedback: {If(feedbackRecords.Count > 0, feedbackRecords.Average(Function(f) f.Rating), 0):F2}/5")
		Dim result As String = report.ToString()
		LogActivity("Satisfaction Reported", "Generated workshop satisfaction report")
		Return result
	End Function

	' Optimize feedback processing
	Private Sub OptimizeFeedbackProcessing()
		' GroupBy keeps only the first record per WorkshopId in list order, so three ratings for
		' one workshop shrink to the earliest listed one; ToList fixes the result before the list
		' is cleared.
		Dim processedRatings As IEnumerable(Of ParticipantFeedback) = feedbackRecords.GroupBy(Function(f) f.WorkshopId).Select(Function(g) g.First()).ToList()
		' Clearing is only possible here because the line above already copied the kept records; a
		' deferred query would read the emptied list and re-add nothing.
		feedbackRecords.Clear()
		' Kept records go back through AddFeedbackRecord rather than a direct list add, one call
		' per distinct workshop.
		processedRatings.ToList().ForEach(Sub(f) AddFeedbackRecord(f))
		DisplayNotification("Feedback processing optimized")
		LogActivity("Feedback Processed", "Optimized feedback processing")
	End Sub

	' Implement dynamic inventory
	Private Sub ImplementDynamicInventory()
		' Keys are copied first so the loop does not walk the live key collection while values are
		' written back.
		inventory.Keys.ToList().ForEach(
			Sub(item)
				If inventory(item) < inventoryThreshold Then
					' A low item is raised by the gap to the threshold: with a threshold of 10 and
					' a stock of 4 it gains 6 and ends at 10, and Math.Max keeps the increase at
					' least 1.
					inventory(item) += Math.Max(1, inventoryThreshold - inventory(item))
				End If
			End Sub)
		UpdateInventoryDisplay()
		DisplayNotification("Dynamic inventory implemented")
		LogActivity("Inventory Dynamic", "Applied dynamic inventory adjustments")
	End Sub

	' Enhance supplier engagement
	Private Sub EnhanceSupplierEngagement()
		Dim tasks As IEnumerable(Of Task) = materialSuppliers.Select(Function(supplier) EngageSupplierAsync(supplier))
		' ToArray starts one EngageSupplierAsync call per supplier; WaitAll blocks until all
		' finish, returns at once for no suppliers, and raises an AggregateException if any task
		' faults.
		Task.WaitAll(tasks.ToArray())
		DisplayNotification("Supplier engagement optimized")
		LogActivity("Engagement Optimized", "Enhanced supplier engagement")
	End Sub

	' Generate workshop accessibility report
	Private Function GenerateWorkshopAccessibilityReport() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Workshop Accessibility Report")
		' P2 multiplies by 100, so 15 participants against a maximum of 20 prints 75.00 %.
		report.AppendLine($"Participant Capacity: {(CDbl(participantList.Count) / maxParticipants):P2}")
		Dim result As String = report.ToString()
		LogActivity("Accessibility Reported", "Generated workshop accessibility report")
		Return result
	End Function

	' Implement smart template selection
	Private Sub ImplementSmartTemplateSelection()
		' Only templates with at least 3 participants are copied out; the copy is complete before
		' the Clear on the next line.
		Dim templatesToKeep As Dictionary(Of String, WorkshopTemplate) = workshopTemplates.Where(Function(kvp) kvp.Value.Participants >= 3).ToDictionary(Function(kvp) kvp.Key, Function(kvp) kvp.Value)
		workshopTemplates.Clear()
		' Each kept key and template pair is passed whole to AddWorkshopTemplate, and theme
		' templates load only after these are back.
		templatesToKeep.ToList().ForEach(AddressOf AddWorkshopTemplate)
		LoadThemeSpecificTemplates()
		DisplayNotification("Smart templates implemented")
		LogActivity("Templates Smart", "Applied smart template selection")
	End Sub

	' Optimize participant interactions
	Private Sub OptimizeParticipantInteractions()
		Dim tasks As IEnumerable(Of Task) = participantList.Select(Function(p) BoostInteractionAsync(p))
		' One BoostInteractionAsync task per participant; the wait ends only when all have
		' completed.
		Task.WaitAll(tasks.ToArray())
		DisplayNotification("Participant interaction optimized")
		LogActivity("Interaction Optimized", "Enhanced participant interactions")
	End Sub

	' Generate workshop adaptability report
	Private Function GenerateWorkshopAdaptabilityReport() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Workshop Adaptability Report")
		report.AppendLine($"Template Flexibility: {workshopTemplates.Count}")
		' Both figures are plain counts: the number of templates and the number of themes
		' returned.
		report.AppendLine($"Theme Adaptability: {GetAvailableThemes().Count}")
		Dim result As String = report.ToString()
		LogActivity("Adaptability Reported", "Generated workshop adaptability report")
		Return result
	End Function

	' Enhance feedback for low ratings
	Private Sub EnhanceLowRatedFeedback()
		' BoostParticipant is called for every feedback record on a snapshot copy; no rating test
		' happens here.
		feedbackRecords.ToList().ForEach(
		Sub(f)
			BoostParticipant(f)
		End Sub)
		DisplayNotification("Feedback enhancement implemented")
		LogActivity("Feedback Enhanced", "Enhanced low-rated feedback")
	End Sub

	' Optimize schedule management
	Private Sub OptimizeScheduleManagement()
		' Keys dated before the local DateTime.Now are fixed in a list before any
		' CancelWorkshopAsync call starts, so the selection is not read again while cancellations
		' run.
		Dim tasks As IEnumerable(Of Task) = workshopSchedule.Keys.Where(Function(dt) dt < DateTime.Now).ToList().Select(Function(dt) CancelWorkshopAsync(dt))
		Task.WaitAll(tasks.ToArray())
		DisplayNotification("Schedule management optimized")
		LogActivity("Schedule Optimized", "Cleaned up past schedules")
	End Sub

	' Generate participant resilience report
	Private Function GenerateParticipantResilienceReport() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Participant Resilience Report")
		' Math.Max keeps the divisor at least 1: 6 records over 4 participants prints 150.00 %,
		' and 3 records with no participants prints 300.00 %.
		report.AppendLine($"Feedback Consistency: {(CDbl(feedbackRecords.Count) / Math.Max(1, participantList.Count)):P2}")
		Dim result As String = report.ToString()
		LogActivity("Resilience Reported", "Generated participant resilience report")
		Return result
	End Function

	' Implement smart pricing
	Private Sub ImplementSmartPricing()
		' Maps each tier name to the function that turns its current value into the new Decimal
		' rate.
		Dim tierRates As New Dictionary(Of String, Func(Of Double, Decimal)) From {
		{"Standard", AddressOf ApplyGrowthFactor},
		{"Premium", AddressOf CalculatePremiumRate}
	}
		' Every existing tier key must be Standard or Premium or the lookup throws
		' KeyNotFoundException; a new dictionary replaces the field, so references to the old one
		' keep the old rates.
		pricingTiers = pricingTiers.ToDictionary(Function(kvp) kvp.Key, Function(kvp) tierRates(kvp.Key)(kvp.Value))
		DisplayNotification("Smart pricing implemented")
		LogActivity("Pricing Smart", "Applied smart pricing rules")
	End Sub

	' Implement dynamic engagement
	Private Sub ImplementDynamicEngagement()
		' AssignRandomTheme is called once per participant on a copy of the list.
		participantList.ToList().ForEach(
			Sub(item)
				AssignRandomTheme(item)
			End Sub)
		DisplayNotification("Dynamic engagement implemented")
		LogActivity("Engagement Dynamic", "Applied dynamic engagement rules")
	End Sub

	' Generate material performance report
	Private Function GenerateMaterialPerformanceReport() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Material Performance Report")
		' The mean stock divided by the threshold: stocks 5 and 15 with threshold 10 print 100.00
		' %, and an empty inventory prints 0.00 %; the other sustainability and performance usage
		' lines use the same formula.
		report.AppendLine($"Usage Efficiency: {If(inventory.Count > 0, inventory.Values.Average(), 0) / inventoryThreshold:P2}")
		Dim result As String = report.ToString()
		LogActivity("Performance Reported", "Generated material performance report")
		Return result
	End Function

	' Generate supplier performance metrics
	Private Function GenerateSupplierPerformanceMetrics() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Supplier Performance Metrics")
		' Averages SuppliedMaterialCount across suppliers, so counts 2 and 5 print 3.50, and no
		' suppliers print 0.00.
		report.AppendLine($"Material Diversity: {If(materialSuppliers.Count > 0, materialSuppliers.Average(Function(s) s.SuppliedMaterialCount()), 0):F2}")
		Dim result As String = report.ToString()
		LogActivity("Metrics Reported", "Generated supplier performance metrics")
		Return result
	End Function

	' Generate workshop sustainability metrics
	Private Function GenerateWorkshopSustainabilityMetrics() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Workshop Sustainability Metrics")
		report.AppendLine($"Material Efficiency: {If(inventory.Count > 0, inventory.Values.Average(), 0) / inventoryThreshold:P2}")
		Dim result As String = report.ToString()
		LogActivity("Metrics Reported", "Generated workshop sustainability metrics")
		Return result
	End Function

	' Implement dynamic participant engagement
	Private Sub ImplementDynamicParticipantEngagement()
		' Only participants that IsInactiveParticipant accepts get a SendManagementFeedbackAsync
		' task.
		Dim tasks As IEnumerable(Of Task) = participantList.Where(Function(p) IsInactiveParticipant(p)).Select(Function(p) SendManagementFeedbackAsync(p))
		Task.WaitAll(tasks.ToArray())
		DisplayNotification("Dynamic participant engagement implemented")
		LogActivity("Engagement Dynamic", "Applied dynamic participant engagement")
	End Sub

	' Generate material sustainability metrics
	Private Function GenerateMaterialSustainabilityMetrics() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Material Sustainability Metrics")
		report.AppendLine($"Usage Efficiency: {If(inventory.Count > 0, inventory.Values.Average(), 0) / inventoryThreshold:P2}")
		Dim result As String = report.ToString()
		LogActivity("Metrics Reported", "Generated material sustainability metrics")
		Return result
	End Function

	' Optimize feedback engagement
	Private Sub OptimizeFeedbackEngagement()
		' The bar is half of all feedback, rounded down by integer division: with 7 records a
		' participant with 2 qualifies and one with 3 does not, and with no feedback nobody
		' qualifies; the whole list is scanned once per participant.
		Dim tasks As IEnumerable(Of Task) = participantList.Where(Function(p) feedbackRecords.Where(Function(f) f.ParticipantID = p.ID).Count() < feedbackRecords.Count \ 2).Select(Function(p) NurtureParticipantAsync(p))
		Task.WaitAll(tasks.ToArray())
		DisplayNotification("Feedback engagement optimized")
		LogActivity("Engagement Optimized", "Optimized feedback engagement")
	End Sub

	' Generate supplier sustainability metrics
	Private Function GenerateSupplierSustainabilityMetrics() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Supplier Sustainability Metrics")
		' Sums supplier material counts rather than averaging them, so no suppliers give 0.
		report.AppendLine($"Material Coverage: {materialSuppliers.Sum(Function(s) s.SuppliedMaterialCount())}")
		Dim result As String = report.ToString()
		LogActivity("Metrics Reported", "Generated supplier sustainability metrics")
		Return result
	End Function

	' Implement smart participant management
	Private Sub ImplementSmartParticipantManagement()
		' ToList takes a snapshot, so the loop does not enumerate participantList itself while
		' ActivateParticipant runs.
		Dim inactiveParticipants As List(Of Participant) = participantList.Where(Function(p) IsInactiveParticipant(p)).ToList()
		inactiveParticipants.ForEach(
		Sub(p)
			ActivateParticipant(p)
		End Sub)
		DisplayNotification("Smart participant management implemented")
		LogActivity("Management Smart", "Applied smart participant management")
	End Sub

	' Generate participant sustainability metrics
	Private Function GenerateParticipantSustainabilityMetrics() As String
		Dim report As New System.Text.StringBuilder()
		' The heading is the only content, so the returned string is that single line.
		report.AppendLine("Participant Sustainability Metrics")
		Dim result As String = report.ToString()
		LogActivity("Metrics Reported", "Generated participant sustainability metrics")
		Return result
	End Function

	' Optimize supplier sustainability
	Private Sub OptimizeSupplierSustainability()
		Dim tasks As IEnumerable(Of Task) = materialSuppliers.Select(Function(supplier) OptimizeSupplierAsync(supplier))
		Task.WaitAll(tasks.ToArray())
		DisplayNotification("Supplier sustainability optimized")
		LogActivity("Sustainability Optimized", "Optimized supplier sustainability")
	End Sub

	' Generate workshop performance metrics
	Private Function GenerateWorkshopPerformanceMetrics() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Workshop Performance Metrics")
		' The percent sign is literal text, not the P format, so CalculateWorkshopEfficiency's value is printed
		' unscaled.
		report.AppendLine($"Efficiency: {CalculateWorkshopEfficiency():F2}%")
		report.AppendLine($"Popularity: {ComputeWorkshopPopularity():F2}")
		' Uses the same average as the satisfaction report, with 0 when there is no feedback.
		report.AppendLine($"Satisfaction: {If(feedbackRecords.Count > 0, feedbackRecords.Average(Function(f) f.Rating), 0):F2}/5")
		Dim result As String = report.ToString()
		LogActivity("Metrics Reported", "Generated workshop performance metrics")
		Return result
	End Function

	' Optimize supplier engagement dynamically
	Private Sub ImplementDynamicSupplierEngagement()
		Dim tasks As IEnumerable(Of Task) = materialSuppliers.Select(Function(supplier) EngageSupplierAsync(supplier))
		Task.WaitAll(tasks.ToArray())
		DisplayNotification("Dynamic supplier engagement implemented")
		LogActivity("Engagement Dynamic", "Applied dynamic supplier engagement")
	End Sub

	' Generate material performance metrics
	Private Function GenerateMaterialPerformanceMetrics() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Material Performance Metrics")
		report.AppendLine($"Usage Efficiency: {If(inventory.Count > 0, inventory.Values.Average(), 0) / inventoryThreshold:P2}")
		Dim result As String = report.ToString()
		LogActivity("Metrics Reported", "Generated material performance metrics")
		Return result
	End Function

	' Enhance participant sustainability
	Private Sub OptimizeParticipantSustainability()
		' Only participants with a satisfaction above 0 are notified, so those at 0 or below are
		' skipped.
		Dim tasks As IEnumerable(Of Task) = participantList.Where(Function(p) p.GetSatisfaction() > 0).Select(Function(p) NotifyParticipantAsync(p))
		Task.WaitAll(tasks.ToArray())
		DisplayNotification("Participant sustainability optimized")
		LogActivity("Sustainability Optimized", "Optimized participant sustainability")
	End Sub

	' Generate supplier performance report
	Private Function GenerateSupplierPerformanceReport() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Supplier Performance Report")
		report.AppendLine($"Material Diversity: {If(materialSuppliers.Count > 0, materialSuppliers.Average(Function(s) s.SuppliedMaterialCount()), 0):F2}")
		Dim result As String = report.ToString()
		LogActivity("Report Generated", "Generated supplier performance report")
		Return result
	End Function

	' Implement smart supplier management
	Private Sub ImplementSmartSupplierManagement()
		' Suppliers count as inactive here when they supply zero materials.
		Dim inactiveSuppliers As List(Of Supplier) = materialSuppliers.Where(Function(s) s.SuppliedMaterialCount() = 0).ToList()
		DisplayNotification("Smart supplier management implemented")
		LogActivity("Management Smart", "Applied smart supplier management")
	End Sub

	' Generate participant performance metrics
	Private Function GenerateParticipantPerformanceMetrics() As String
		Dim report As New System.Text.StringBuilder()
		report.AppendLine("Participant Performance Metrics")
		' Engagement Rate repeats the capacity ratio and Feedback Rate repeats the consistency
		' ratio, with the same results for the same inputs.
		report.AppendLine($"Engagement Rate: {CDbl(participantList.Count) / maxParticipants:P2}")
		report.AppendLine($"Feedback Rate: {CDbl(feedbackRecords.Count) / Math.Max(1, participantList.Count):P2}")
		Dim result As String = report.ToString()
		LogActivity("Metrics Reported", "Generated participant performance metrics")
		Return result
	End Function
End Class
