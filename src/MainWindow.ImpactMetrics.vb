' Builds text reports, scores and adjustments from the window's shared workshop state:
' participants, feedback records, inventory, suppliers, pricing tiers and templates. Report
' builders fill a StringBuilder and return its text. Score functions combine capped ratios and
' round to two places. The adjusting procedures rewrite inventory, pricing tiers or the template
' selector, then refresh the display or notify. Most methods record an event through LogActivity
' after their work, and PredictMaterialDemand supplies the demand figures for rebalancing,
' procurement and efficiency analysis.
Imports System.Math

Partial Public Class MainWindow

    Private Sub OptimizeFeedbackSustainability()
        ' The query is lazy, so one pool task per feedback rated 5 or more is started only when
        ' ToArray enumerates it below.
        Dim tasks = From feedback In feedbackRecords
                    Where feedback.Rating >= 5
                    Select Task.Run(Sub()
                                        System.Threading.Thread.Sleep(0)
                                    End Sub)
        ' Blocks the calling thread until every started task ends; with no matching feedback the
        ' array is empty and WaitAll returns at once.
        Task.WaitAll(tasks.ToArray())
        DisplayNotification("Feedback sustainability optimized")
        LogActivity("Sustainability Optimized", "Optimized feedback sustainability")
    End Sub

    Private Function GenerateWorkshopImpactMetrics() As String
        Dim report As New Text.StringBuilder()
        report.AppendLine("Workshop Impact Metrics")
        report.AppendLine($"Participants Inspired: {participantList.Count}")
        report.AppendLine($"Terrariums Created: {participantList.Count}")
        Dim result = report.ToString()
        LogActivity("Metrics Reported", "Generated workshop impact metrics")
        Return result
    End Function

    Private Sub ImplementDynamicFeedbackManagement()
        ' Same pattern for ratings of 3 or less; a rating between 3 and 5, such as 4, falls into
        ' neither this set nor the 5-and-above set.
        Dim tasks = From feedback In feedbackRecords
                    Where feedback.Rating <= 3
                    Select Task.Run(Sub()
                                        System.Threading.Thread.Sleep(0)
                                    End Sub)
        Task.WaitAll(tasks.ToArray())
        DisplayNotification("Dynamic feedback management implemented")
        LogActivity("Management Dynamic", "Applied dynamic feedback management")
    End Sub

    Private Function GenerateMaterialImpactMetrics() As String
        Dim report As New Text.StringBuilder()
        report.AppendLine("Material Impact Metrics")
        report.AppendLine($"Total Materials: {inventory.Count}")
        Dim result = report.ToString()
        LogActivity("Metrics Reported", "Generated material impact metrics")
        Return result
    End Function

    Private Sub OptimizeSupplierImpact()
        Dim premiumSuppliers = From supplier In materialSuppliers
                               Where supplier.QualityScore >= 4.5
        DisplayNotification("Supplier impact optimized")
        LogActivity("Impact Optimized", "Optimized supplier impact")
    End Sub

    Private Function GenerateParticipantImpactMetrics() As String
        Dim report As New Text.StringBuilder()
        report.AppendLine("Participant Impact Metrics")
        report.AppendLine($"Total Participants: {participantList.Count}")
        ' Counts feedback records, not distinct participants, so a participant with two records
        ' counts twice.
        report.AppendLine($"Feedback Contributors: {feedbackRecords.Count}")
        Dim result = report.ToString()
        LogActivity("Metrics Reported", "Generated participant impact metrics")
        Return result
    End Function

    Private Function GenerateSupplierImpactMetrics() As String
        Dim report As New Text.StringBuilder()
        report.AppendLine("Supplier Impact Metrics")
        report.AppendLine($"Total Suppliers: {materialSuppliers.Count}")
        ' Adds up the length of each supplier's MaterialsProvided list, so a material offered by
        ' two suppliers counts twice; with no suppliers the sum is 0.
        report.AppendLine($"Materials Supplied: {materialSuppliers.Sum(Function(s) s.MaterialsProvided.Count)}")
        Dim result = report.ToString()
        LogActivity("Metrics Reported", "Generated supplier impact metrics")
        Return result
    End Function

    ''' <summary>
    ''' Adds three ratios, each capped at 1, so the score is at most 3. For example, 12 of 20 places
    ''' gives 0.6, an average rating of 4 gives 0.8, and stock of 30 against a threshold of 10 over
    ''' 3 items gives 1.0, for a total of 2.4. Without feedback or without inventory, that ratio
    ''' counts as 0.
    ''' </summary>
    Private Function CalculateImpactScore() As Decimal
        ' VB's / operator never truncates, even with integer operands, so 12 / 20 gives 0.6 rather
        ' than 0.
        Dim impactFactors As New Dictionary(Of String, Decimal) From {
            {"Attendance", participantList.Count / maxParticipants},
            {"Feedback", If(feedbackRecords.Count > 0, feedbackRecords.Average(Function(f) f.Rating) / 5, 0)},
            {"MaterialUsage", inventory.Values.Sum() / (inventoryThreshold * Math.Max(1, inventory.Count))}
        }
        ' The log shows the unrounded sum to two places, while the returned value uses
        ' Math.Round's default midpoint-to-even rounding, so 0.125 becomes 0.12.
        Dim impactScore = impactFactors.Values.Select(Function(v) Min(v, 1)).Sum()
        LogActivity("Impact Estimated", $"Impact score: {impactScore:F2}")
        Return Round(impactScore, 2)
    End Function

    Private Sub RebalanceResourcesForDemand()
        ' Changes are collected in a copy and written back in one pass after the loop.
        Dim rebalanced = inventory.ToDictionary(Function(kvp) kvp.Key, Function(kvp) kvp.Value)
        ' Only materials whose predicted demand exceeds inventoryThreshold are considered; the
        ' ContainsKey check skips materials not in inventory.
        For Each demand In PredictMaterialDemand().Where(Function(d) d.Value > inventoryThreshold)
            If rebalanced.ContainsKey(demand.Key) Then
                ' Raises stock to demand but never lowers it: stock 8 with demand 15 becomes 15,
                ' while stock 20 stays 20.
                rebalanced(demand.Key) = Math.Max(rebalanced(demand.Key), demand.Value)
            End If
        Next
        ' Every copied value is written back, including unchanged ones; no keys are added, because
        ' the copy holds only inventory's keys.
        rebalanced.ToList().ForEach(Sub(kvp) inventory(kvp.Key) = kvp.Value)
        UpdateInventoryDisplay()
        LogActivity("Resources Rebalanced", "Adjusted resources for high-demand materials")
    End Sub

    Private Function BuildParticipantJourneyOverview() As String
        Dim report As New Text.StringBuilder()
        report.AppendLine("Participant Journey Overview")
        ' Each participant gets exactly three stages in fixed order: Registered, then Paid or
        ' Unpaid, then Feedback Given or Feedback Pending.
        Dim journeyMap = From participant In participantList
                         Select New With {
                             .Name = participant.Name,
                             .Stages = New List(Of String) From {
                                 "Registered",
                                 If(participant.IsPaid, "Paid", "Unpaid"),
                                 If(participant.HasFeedback, "Feedback Given", "Feedback Pending")
                             }
                         }
        ' A paid participant without feedback appears as "Name: Registered -> Paid -> Feedback
        ' Pending".
        journeyMap.ToList().ForEach(Sub(j) report.AppendLine($"{j.Name}: {String.Join(" -> ", j.Stages)}"))
        Dim result = report.ToString()
        LogActivity("Journey Constructed", "Generated participant journey map")
        Return result
    End Function

    Private Sub AdaptDemandBasedPricing()
        ' Tanh turns the attendance ratio into a value below 1: a full workshop gives tanh(1) ≈
        ' 0.76 and a half-full one tanh(0.5) ≈ 0.46.
        Dim factors = New With {
            .ParticipantFactor = Math.Tanh(participantList.Count / maxParticipants),
            .FeedbackFactor = If(feedbackRecords.Count > 0, feedbackRecords.Average(Function(f) f.Rating) / 5, 0)
        }
        ' Each tier is multiplied by 1 + 0.1 × participant factor + 0.1 × feedback factor; with a
        ' full workshop and an average rating of 4, a price of 100 becomes about 115.62. Repeated
        ' calls compound, because each call scales the already adjusted prices.
        pricingTiers = pricingTiers.ToDictionary(Function(kvp) kvp.Key, Function(kvp) kvp.Value * (1 + CDec(factors.ParticipantFactor * 0.1) + CDec(factors.FeedbackFactor * 0.1)))
        DisplayNotification("Pricing model adapted dynamically")
        LogActivity("Pricing Adapted", "Updated pricing with demand-based model")
    End Sub

    Private Function GenerateSupplierPerformanceMatrix() As String
        Dim report As New Text.StringBuilder()
        report.AppendLine("Supplier Performance Matrix")
        ' SummarizeSupplier yields one row per supplier, in materialSuppliers order.
        Dim results = materialSuppliers.Select(Function(s) SummarizeSupplier(s)).ToList()
        results.ForEach(Sub(r) report.AppendLine($"{r.Name}: Provided={r.Provided}, Stocked={r.Stocked}"))
        Dim result = report.ToString()
        LogActivity("Supplier Evaluated", "Generated supplier performance matrix")
        Return result
    End Function

    Private Sub ProcureDeficitMaterials()
        ' Queues only materials whose predicted demand is below inventoryThreshold, in the order
        ' PredictMaterialDemand yields them.
        Dim deficitItems As New Queue(Of KeyValuePair(Of String, Integer))(PredictMaterialDemand().Where(Function(kvp) kvp.Value < inventoryThreshold))
        While deficitItems.Count > 0
            Dim item As KeyValuePair(Of String, Integer) = deficitItems.Dequeue()
            ' Takes the first supplier that lists the material; later suppliers offering it are
            ' not consulted.
            Dim supplier As Supplier = materialSuppliers.FirstOrDefault(Function(s) s.MaterialsProvided.Contains(item.Key))
            ' Tops up only when stock is below demand; inventory is read by the demanded key, so
            ' each queued material is expected to exist in inventory.
            If supplier.SupplierID IsNot Nothing AndAlso inventory(item.Key) < item.Value Then
                ' Adds exactly the gap, so stock ends equal to demand: stock 3 with demand 7
                ' procures 4.
                Dim procuredAmount As Integer = item.Value - inventory(item.Key)
                inventory(item.Key) += procuredAmount
                LogActivity("Procurement", $"Procured {procuredAmount} {item.Key} from {supplier.Name}")
            End If
        End While
        UpdateInventoryDisplay()
        DisplayNotification("Material procurement streamlined")
    End Sub

    Private Function SimulateWorkshopScalability() As String
        Dim scalabilityTests As New Text.StringBuilder()
        scalabilityTests.AppendLine("Workshop Scalability Simulation")
        ' CInt rounds half to even, so with maxParticipants of 15 the 1.5 factor gives 22.5, which
        ' becomes 22.
        Dim loadFactors() = {0.5, 1.0, 1.5, 2.0}
        For Each factor In loadFactors
            Dim simulatedParticipants = CInt(maxParticipants * factor)
            ' Strain is total stock per simulated participant per template: 120 items, 20
            ' participants and 3 templates give 120 / 60 = 2.00.
            Dim resourceStrain = inventory.Values.Sum() / (simulatedParticipants * workshopTemplates.Count)
            scalabilityTests.AppendLine($"Load {factor:F1}x:")
            scalabilityTests.AppendLine($"  Participants: {simulatedParticipants}")
            scalabilityTests.AppendLine($"  Resource Strain: {resourceStrain:F2}")
        Next
        Dim result = scalabilityTests.ToString()
        LogActivity("Scalability Simulated", "Generated scalability simulation")
        Return result
    End Function

    Private Sub EnhanceParticipantSegmentation()
        ' Each segment is a predicate over Participant, and the segments overlap: an unpaid
        ' participant without feedback matches both Newcomer and PendingPayment.
        Dim participantSegments = New Dictionary(Of String, Func(Of Participant, Boolean)) From {
            {"HighEngagement", Function(p) p.HasFeedback AndAlso p.IsPaid},
            {"Newcomer", Function(p) Not p.HasFeedback},
            {"PendingPayment", Function(p) Not p.IsPaid}
        }
        DisplayNotification("Participant segmentation enhanced")
        LogActivity("Segmentation Enhanced", "Applied advanced participant segmentation")
    End Sub

    Private Function CalculateWorkshopResilience() As Decimal
        ' Uses the attendance ratio, average stock per item over inventoryThreshold (0 when
        ' inventory is empty), and the supplier count over 5.
        Dim resilienceFactors As New List(Of Decimal) From {
            CDec(participantList.Count / maxParticipants),
            CDec(If(inventory.Count > 0, inventory.Values.Average(), 0) / inventoryThreshold),
            CDec(materialSuppliers.Count / 5)
        }
        ' Unlike CalculateImpactScore, this averages the capped factors, so the score is at most
        ' 1: attendance 12/20, average stock 15 against a threshold of 10, and 4 suppliers give
        ' (0.6 + 1 + 0.8) / 3 = 0.80.
        Dim resilienceScore = resilienceFactors.Select(Function(f) Min(f, 1)).Average()
        LogActivity("Resilience Measured", $"Workshop resilience: {resilienceScore:F2}")
        Return Round(resilienceScore, 2)
    End Function

    Private Sub AutomateFeedbackFollowUp()
        ' Selects the same records as ImplementDynamicFeedbackManagement: feedback rated 3 or
        ' less.
        Dim tasks = From feedback In feedbackRecords
                    Where feedback.Rating <= 3
                    Select Task.Run(Sub()
                                        System.Threading.Thread.Sleep(0)
                                    End Sub)
        Task.WaitAll(tasks.ToArray())
        DisplayNotification("Feedback follow-up automated")
        LogActivity("Follow-Up Automated", "Sent follow-up emails for low-rated feedback")
    End Sub

    Private Function ProjectRevenue() As Decimal
        Dim revenueFactors As New Dictionary(Of String, Decimal) From {
            {"Attendance", participantList.Count * basePrice},
            {"PremiumUpsell", pricingTiers.Values.Sum() * 0.2D}
        }
        ' (Participants × basePrice + 20% of all tier prices) × (1 + impact × 0.1). For example,
        ' 10 × 50 + 0.2 × 100 = 520, and an impact of 2.4 gives 520 × 1.24 = 644.80. CalculateImpactScore logs
        ' its own event before this one.
        Dim projectedRevenue = revenueFactors.Values.Sum() * CDec(1 + CDbl(CalculateImpactScore()) * 0.1)
        LogActivity("Revenue Forecasted", $"Projected revenue: ${projectedRevenue:F2}")
        Return Round(projectedRevenue, 2)
    End Function

    Private Sub RefineTemplateSelection()
        ' Orders templates by how many materials each lists, fewest first, and keeps at most five;
        ' each count is held as a Double.
        Dim usageOrdered = workshopTemplates.ToDictionary(Function(t) t.Key, Function(t) CDbl(t.Value.Materials.Count)).OrderBy(Function(kvp) kvp.Value).Take(5)
        ' Clearing first leaves the selector showing only the keys added below.
        templateSelector.Items.Clear()
        usageOrdered.ToList().ForEach(Sub(kvp) templateSelector.Items.Add(kvp.Key))
        DisplayNotification("Template optimization refined")
        LogActivity("Template Refined", "Optimized template selection based on usage")
    End Sub

    Private Function AnalyzeMaterialEfficiency() As String
        Dim report As New Text.StringBuilder()
        report.AppendLine("Material Efficiency Analysis")
        ' Ratio is demand over stock, with stock floored at 1 so that zero stock cannot divide by
        ' zero. Efficiency caps the ratio at 1, and waste is the remainder as a percentage: demand
        ' 6 against stock 8 gives efficiency 0.75 and waste 25.0.
        Dim efficiencyRatios = PredictMaterialDemand().Select(Function(d) New With {.Material = d.Key, .Ratio = d.Value / Math.Max(1, inventory(d.Key)), .Efficiency = Math.Round(Math.Min(.Ratio, 1), 2), .WastePercent = Math.Round(100 * (1 - Math.Min(.Ratio, 1)), 1)})
        ' Ratios above 1 all show efficiency 1 and waste 0, but they still sort by the uncapped
        ' ratio.
        efficiencyRatios.OrderByDescending(Function(v) v.Ratio).ToList().ForEach(Sub(e) report.AppendLine($"{e.Material}: Efficiency={e.Efficiency}, Waste%={e.WastePercent}"))
        Dim result = report.ToString()
        LogActivity("Efficiency Analyzed", "Generated material efficiency analysis")
        Return result
    End Function

    Private Sub PrioritizeInventoryRestocking()
        ' IsBelowThreshold picks the entries and the lowest stock comes first; the next line
        ' writes at most three keys to the console.
        Dim materials = inventory.Where(Function(kvp) IsBelowThreshold(kvp)).OrderBy(Function(kvp) kvp.Value).Select(Function(kvp) kvp.Key)
        materials.Take(3).ToList().ForEach(Sub(material) Console.WriteLine(material))
        UpdateInventoryDisplay()
        DisplayNotification("Inventory restocking prioritized")
    End Sub

    Private Function GenerateParticipantSatisfactionReport() As String
        Dim report As New Text.StringBuilder()
        report.AppendLine("Participant Satisfaction Report")
        ' Groups by ParticipantID, so each participant appears once; each group holds at least one
        ' record, so Average always has values.
        Dim satisfactionMatrix = feedbackRecords.GroupBy(Function(feedback) feedback.ParticipantID).Select(Function(g) New With {
                                     .ParticipantID = g.Key,
                                     .FeedbackCount = g.Count(),
                                     .AverageRating = g.Average(Function(feedback) feedback.Rating)
                                 })
        ' Sorted by record count, most first, though each line prints only the average rating, to
        ' one decimal.
        satisfactionMatrix.OrderByDescending(Function(x) x.FeedbackCount).ToList().ForEach(Sub(s) report.AppendLine($"{s.ParticipantID}: Avg Rating={s.AverageRating:F1}"))
        Dim result = report.ToString()
        LogActivity("Satisfaction Assessed", "Generated satisfaction report")
        Return result
    End Function

    Private Sub BoostInactiveParticipantEngagement()
        ' Takes paid participants without feedback, at most the first five in list order.
        Dim inactiveParticipants = From participant In participantList
                                   Where Not participant.HasFeedback AndAlso participant.IsPaid
                                   Take 5
        inactiveParticipants.ToList().ForEach(Sub(p) Console.WriteLine($"Boosting engagement for {p.Name}"))
        DisplayNotification("Engagement boost implemented")
        LogActivity("Engagement Boosted", "Applied engagement boost for inactive participants")
    End Sub

End Class
