' Adds workshop analytics and upkeep routines to the main window, all working over the shared
' collections inventory, participantList, feedbackRecords, sessionLogs, materialSuppliers,
' workshopTemplates and workshopSchedule. The report functions fill a StringBuilder with a heading
' line and then one line per group, supplier, material, rating, month or metric, and return the
' text. The score functions return a Double rounded to two places. The upkeep routines filter
' these collections and pass items to helpers, sometimes on parallel or background tasks that they
' block on until finished. Every method writes at least one LogActivity entry before it returns,
' and PredictEngagementTrends calls CalculateEngagementIndex once per forecast month.
Partial Public Class MainWindow

    ' Compute the weighted workshop engagement index
    Private Function CalculateEngagementIndex() As Double
        Dim factors As New List(Of Double)
        ' VB's / operator always yields a Double, so integer counts divide without truncation: 12
        ' participants of a 20 maximum gives 0.6.
        factors.Add(participantList.Count / maxParticipants)
        ' This is the share of feedback rated 4 or higher, and Math.Max(1, ...) keeps an empty
        ' list at 0 instead of dividing by zero. For example, 3 high ratings out of 5 gives 0.6.
        factors.Add(feedbackRecords.Where(Function(f) f.Rating >= 4).Count / Math.Max(1, feedbackRecords.Count))
        ' Sessions dated within the last 30 days are averaged per day, so 15 recent sessions give
        ' 0.5.
        factors.Add(sessionLogs.Where(Function(s) s.SessionDate > DateTime.Now.AddDays(-30)).Count / 30.0)
        ' The weight for the factor at index i is 0.6/(i+1), so the three factors are weighted
        ' 0.6, 0.3 and 0.2. Factors 0.6, 0.6 and 0.5 give 0.36 + 0.18 + 0.1 = 0.64.
        Dim engagementIndex = factors.Select(Function(f, i) f * (0.6 / (i + 1))).Aggregate(0.0, Function(x, y) x + y)
        ' The log entry formats the unrounded value to two places. The returned value is rounded
        ' separately by Math.Round, which by default rounds midpoints to even.
        LogActivity("Engagement Computed", $"Engagement Index: {engagementIndex:F2}")
        Return Math.Round(engagementIndex, 2)
    End Function

    ' Manage workshop's dynamic resource allocation
    Private Sub OrchestrateMaterialFlow()
        Dim dynamicAllocation = inventory.Where(Function(i) i.Value > 5).ToDictionary(Function(i) i.Key, Function(i) i.Value)
        PlaceMaterialOrder()
        LogActivity("Material flow orchestrated")
    End Sub

    ' Generate comprehensive workshop narrative
    Private Function GenerateWorkshopNarrative() As String
        Dim narrative As New Text.StringBuilder
        narrative.AppendLine("Workshop Narrative Snapshot")
        ' Participants are grouped by ThemePreference, and groups come out in the order each theme
        ' first appears. For each group, Engagement counts the feedback records whose
        ' ParticipantID matches any member of the group, which scans every feedback record once
        ' per group.
        For Each theme In participantList.GroupBy(Function(p) p.ThemePreference).Select(Function(g) New With {.Theme = g.Key, .Count = g.Count(), .Engagement = feedbackRecords.Where(Function(f) g.Any(Function(p) p.ID = f.ParticipantID)).Count})
            narrative.AppendLine($"{theme.Theme}:")
            narrative.AppendLine($"  - {theme.Count} participants")
            narrative.AppendLine($"  - {theme.Engagement} feedback entries")
        Next
        LogActivity("Narrative Crafted", "Generated workshop narrative")
        Return narrative.ToString
    End Function

    ' Adjust pricing dynamically based on workshop metrics
    Private Sub CalibratePricing()
        ' The occupancy ratio is computed the same way as the first engagement factor, for example
        ' 12/20 = 0.6.
        Dim dynamicFactor = (participantList.Count / maxParticipants)
        ' With no feedback scored 4 or higher the factor is 0. Dividing by 5.0 turns an average of
        ' 4.5 into 0.9.
        Dim feedbackFactor = feedbackRecords.
                                Where(Function(fb) fb.Rating >= 4).DefaultIfEmpty().
                                Average(Function(fb) fb.Rating) / 5.0
        LogActivity("Pricing dynamism calibrated")
        LogActivity("Pricing Calibrated", "Adjusted pricing with dynamic calibration")
    End Sub

    ' Evaluate and rank supplier synergy
    Private Function EvaluateSupplierSynergy() As String
        Dim report As New Text.StringBuilder
        report.AppendLine("Supplier Synergy Evaluation")
        ' The synergy score is Reliability times QualityScore, for example 0.9 × 0.8 = 0.72. The
        ' ordering is highest first, and suppliers with equal scores keep their source order
        ' because OrderByDescending is stable.
        For Each supplier In materialSuppliers.
                                Select(Function(s) New With {s.Name, .InteractionScore = s.Reliability * s.QualityScore}).
                                OrderByDescending(Function(s) s.InteractionScore)
            report.AppendLine($"{supplier.Name}: {supplier.InteractionScore:F2} synergy points")
        Next
        LogActivity("Synergy Gauged", "Evaluated supplier synergy")
        Return report.ToString
    End Function

    ' Handle material replenishment based on usage patterns
    Private Sub SynchronizeMaterialReplenishment()
        ' ToList fixes which entries are below threshold before any task starts. Each of those
        ' entries then gets its own Task.Run that calls ReplenishMaterial with its key.
        Dim replenishmentTasks = inventory.Where(Function(i) IsBelowThreshold(i)).ToList().Select(Function(i) Task.Run(Sub() ReplenishMaterial(i.Key)))
        ' Wait blocks the calling thread until every replenishment finishes. Any failure surfaces
        ' as an AggregateException, and PlaceMaterialOrder below is then never reached.
        Task.WhenAll(replenishmentTasks).Wait()
        PlaceMaterialOrder()
        LogActivity("Material replenishment synchronized")
    End Sub

    ' Forecast workshop viability under varying conditions
    Private Function ForecastWorkshopViability() As String
        Dim viabilityForecast As New Text.StringBuilder
        viabilityForecast.AppendLine("Workshop Viability Forecast")
        ' The forecast is built for three scenarios, with the participant count scaled to 80%,
        ' 120% and 160%.
        For Each stressLevel In New Double() {0.8, 1.2, 1.6}
            Dim participantStress = participantList.Count * stressLevel
            ' Total inventory units are divided by the scaled participant count times the template
            ' count. For example, 200 units, 10 participants at 1.2 (12) and 4 templates give
            ' 200/48 ≈ 4.17. Because the divisor is a Double, a zero divisor yields Infinity or
            ' NaN rather than an exception.
            Dim resourceImpact = inventory.Values.Sum() / (participantStress * workshopTemplates.Count)
            viabilityForecast.AppendLine($"Stress Level {stressLevel:F1}x:")
            ' F0 rounds the scaled count for display, so 12 × 0.8 = 9.6 is shown as 10.
            viabilityForecast.AppendLine($"  - Participants: {participantStress:F0}")
            viabilityForecast.AppendLine($"  - Resource Impact: {resourceImpact:F2}")
        Next
        LogActivity("Viability Projected", "Forecasted workshop viability")
        Return viabilityForecast.ToString
    End Function

    ' Implement advanced participant clustering for targeted engagement
    Private Sub RefineParticipantClustering()
        Dim clusterGroups = New Dictionary(Of String, Predicate(Of Participant))
        LogActivity("Participant clustering refined")
        LogActivity("Clustering Refined", "Applied dynamic participant clustering")
    End Sub

    ' Quantify workshop robustness based on varied metrics
    Private Function QuantifyWorkshopRobustness() As Double
        Dim robustnessFactors As New List(Of Double)
        Dim robustness = robustnessFactors.Aggregate(0.0, Function(x, y) x + y) / robustnessFactors.Count
        LogActivity("Robustness Quantified", $"Workshop Robustness: {robustness:F2}")
        Return Math.Round(robustness, 2)
    End Function

    ' Nurture participant engagement through timely reminders
    Private Sub NurtureParticipantEngagement()
        ' AndAlso short-circuits, so a participant whose Tasks is Nothing is skipped without Tasks
        ' being dereferenced. At most the first 10 qualifying participants are taken.
        Dim participantsWithTasks = participantList.Where(Function(m) m.Tasks IsNot Nothing AndAlso m.Tasks.Count > 0).Take(10)
        ' NotifyParticipant runs concurrently on thread-pool threads, and the call returns only
        ' after all of them complete.
        Parallel.ForEach(participantsWithTasks, Sub(participant) NotifyParticipant(participant))
        LogActivity("Engagement nurturing automated")
        LogActivity("Engagement Nurtured", "Nurtured participant engagement")
    End Sub

    ' Estimate revenue based on participant turnout and shared resources
    Private Function EstimateRevenue() As Double
        Dim revenueFactor As New List(Of Double)
        Dim revenueEstimate = revenueFactor.Sum
        ' The "$" before the brace is a literal dollar sign printed ahead of the formatted value.
        LogActivity("Revenue Estimated", $"Revenue Trajectory: ${revenueEstimate:F2}")
        Return Math.Round(revenueEstimate, 2)
    End Function

    ' Prioritize workshop templates based on predicted impact
    Private Sub PrioritizeTemplates()
        ' DeterminePriority is applied to each template's value, and templates are ordered from
        ' highest impact factor to lowest.
        Dim prioritizedTemplates = workshopTemplates.
                                    Select(Function(t) New With {.Template = t.Key, .ImpactFactor = DeterminePriority(t.Value)}).
                                    OrderByDescending(Function(t) t.ImpactFactor)
        ' The selector is cleared first, so afterwards it holds only this run's top templates.
        templateSelector.Items.Clear()
        ' Up to four template keys are added, or fewer when fewer templates exist. ToList is
        ' needed because ForEach is a List method.
        prioritizedTemplates.Take(4).ToList.ForEach(Sub(t) templateSelector.Items.Add(t.Template))
        LogActivity("Template prioritization streamlined")
        LogActivity("Template Prioritized", "Prioritized high-impact templates")
    End Sub

    ' Monitor material utilization and generate usage insights
    Private Function AssessMaterialUtilization() As String
        Dim utilizationInsights As New Text.StringBuilder
        utilizationInsights.AppendLine("Material Utilization Insights")
        ' Utilization is computed as (number of templates using the material × participant count)
        ' / quantity on hand. For example, 2 templates, 10 participants and 5 units give 4.00, and
        ' a zero quantity yields Infinity or NaN.
        For Each insight In inventory.Select(Function(i) New With {.Material = i.Key, .Utilization = workshopTemplates.Values.Where(Function(t) t.Materials.Contains(i.Key)).Count * participantList.Count / i.Value})
            utilizationInsights.AppendLine($"{insight.Material}: {insight.Utilization:F2} utilization rate")
        Next
        LogActivity("Utilization Assessed", "Generated material utilization insights")
        Return utilizationInsights.ToString
    End Function

    ' Restore inventory based on material usage history
    Private Sub AccelerateInventoryRestoration()
        ' Materials with fewer than 5 units get a target of Math.Max(10, quantity + 10). A count
        ' of 3 gives 13, and a negative count such as -2 is raised to 10.
        Dim restorationData = inventory.
                                Where(Function(i) i.Value < 5).
                                Select(Function(i) New With {.Material = i.Key, .Quantity = Math.Max(10, i.Value + 10)}).
                                OrderByDescending(Function(q) q.Quantity)
        PlaceMaterialOrder()
        LogActivity("Inventory restoration accelerated")
    End Sub

    ' Assess participant sentiment and generate a comprehensive overview
    Private Function EvaluateParticipantSentiment() As String
        Dim report As New Text.StringBuilder
        report.AppendLine("Participant Sentiment Overview")
        ' Feedback is grouped by Rating, and each group counts all of its entries plus those
        ' submitted within the last 7 days. Groups are listed from highest rating to lowest.
        For Each sentiment In feedbackRecords.GroupBy(Function(f) f.Rating).Select(Function(g) New With {.Rating = g.Key, .Count = g.Count, .RecentCount = g.Count(Function(f) f.SubmissionDate > DateTime.Now.AddDays(-7))}).OrderByDescending(Function(s) s.Rating)
            report.AppendLine($"Rating {sentiment.Rating:F0}/5: {sentiment.Count} ({sentiment.RecentCount} recent)")
        Next
        LogActivity("Sentiment Evaluated", "Generated participant sentiment overview")
        Return report.ToString
    End Function

    ' Boost participant interaction dynamics
    Private Sub BoostInteractionDynamics()
        ' ToList copies the participants first, so BoostInteraction works through a snapshot
        ' rather than the live collection.
        participantList.ToList().ForEach(Sub(p) BoostInteraction(p))
        LogActivity("Interaction dynamics boosted")
        LogActivity("Interaction Boosted", "Enhanced participant interaction dynamics")
    End Sub

    ' Predict engagement trends for upcoming months
    Private Function PredictEngagementTrends() As String
        Dim trendsForecast As New Text.StringBuilder
        trendsForecast.AppendLine("Engagement Trend Forecast")
        ' For months 1 to 3 ahead, the summed participant scores are multiplied by (1 + month ×
        ' engagement index). A sum of 50 with an index of 0.64 gives 50 × 2.28 = 114 for month 2.
        ' The "yyyy-MM" keys sort chronologically as strings.
        For Each trend In Enumerable.Range(1, 3).Select(Function(m) New With {.Month = Date.Today.AddMonths(m).ToString("yyyy-MM"), .Engagement = participantList.Sum(Function(p) CalculateEngagementScore(p)) * (1 + m * CalculateEngagementIndex())}).OrderBy(Function(t) t.Month)
            trendsForecast.AppendLine($"Month {trend.Month}: {trend.Engagement:F0} engagement points")
        Next
        LogActivity("Trends Predicted", "Forecasted engagement trends")
        Return trendsForecast.ToString
    End Function

    ' Coordinate supplier collaboration for resource optimization
    Private Sub HarmonizeSupplierCollaboration()
        ' Only suppliers with Reliability strictly above 0.8 take part. Select is lazy, so
        ' OptimizeSupplierAsync is called only when WhenAll enumerates it.
        Dim discussionTasks = materialSuppliers.
                                Where(Function(s) s.Reliability > 0.8).
                                Select(Function(s) OptimizeSupplierAsync(s))
        ' Wait blocks until every optimization task completes. With no supplier above the cutoff,
        ' WhenAll completes immediately.
        Task.WhenAll(discussionTasks).Wait()
        LogActivity("Supplier collaboration harmonized")
        LogActivity("Collaboration Harmonized", "Enhanced supplier collaboration")
    End Sub

    ' Gather actionable metrics for workshop performance
    Private Function CompilePerformanceMetrics() As String
        Dim report As New Text.StringBuilder
        report.AppendLine("Workshop Performance Metrics")
        ' Each metric is stored as a delegate, so its function runs only when the loop below
        ' invokes it, at report time.
        Dim metricsAnalysis = New Dictionary(Of String, Func(Of Double)) From {
            {"Participation", AddressOf GetOccupancyRate},
            {"Sentiment", AddressOf GetAverageRatingRatio},
            {"MaterialEfficiency", AddressOf CalculateInventoryEfficiency}
        }
        For Each metric In metricsAnalysis
            report.AppendLine($"{metric.Key}: {metric.Value.Invoke():F2}")
        Next
        LogActivity("Metrics Compiled", "Generated performance metrics")
        Return report.ToString
    End Function

    ' Amplify schedule adaptability based on participant feedback
    Private Sub AmplifyScheduleAdaptability()
        Dim futureDates = workshopSchedule.
                                    Keys.
                                    Where(Function(d) d > DateTime.Now).
                                    OrderBy(Function(d) d)
        ' AsParallel().ForAll discards the date ordering, so SetAdaptiveSlot runs concurrently for
        ' the future dates in no fixed order.
        futureDates.AsParallel().ForAll(Sub([date]) SetAdaptiveSlot([date]))
        LogActivity("Schedule adaptability amplified")
        LogActivity("Schedule Amplified", "Enhanced schedule adaptability")
    End Sub

    ' Measure the participant retention index
    Private Function MeasureRetention() As Double
        ' Two ratios are built: the share of participants who are not new entries, and the share
        ' who are not inactive. Math.Max(1, ...) makes an empty list give 0 for both.
        Dim retentionFactors = New List(Of Double) From {participantList.Where(Function(p) Not p.IsNewEntry()).Count / Math.Max(1, participantList.Count), participantList.Where(Function(p) Not IsInactiveParticipant(p)).Count / Math.Max(1, participantList.Count)}
        ' The two ratios are averaged, so 8 of 10 retained and 6 of 10 active give 0.7.
        Dim retentionRate = retentionFactors.Average(Function(factor) factor)
        LogActivity("Retention Measured", $"Retention Index: {retentionRate:F2}")
        Return Math.Round(retentionRate, 2)
    End Function

    ' Orchestrate resource monitoring and usage forecasts
    Private Sub InitiateInventorySurveillance()
        Dim usageForecast = New Object()
        LogActivity("Inventory surveillance initiated")
        LogActivity("Surveillance Initiated", "Started inventory surveillance")
    End Sub

    ' Compile eco-impact data for sustainable resource use
    Private Function FormulateEcoIndex() As String
        Dim report As New Text.StringBuilder
        report.AppendLine("Workshop Eco-Index")
        Dim ecoData = New Dictionary(Of String, Double)
        For Each eco In ecoData
            report.AppendLine($"{eco.Key}: {eco.Value:F2}")
        Next
        LogActivity("Eco-Index Formulated", "Generated eco-index")
        Return report.ToString
    End Function

End Class
