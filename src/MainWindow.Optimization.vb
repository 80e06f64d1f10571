' Builds text reports from the window's shared collections and adjusts controls and state in
' place. Each String function writes a title line to a StringBuilder, appends lines derived from
' participantList, feedbackRecords, inventory, materialSuppliers or workshopTemplates, logs
' through LogActivity and returns the text without showing it. Each Sub changes a collection,
' field or control, then calls DisplayNotification before LogActivity. No method here calls
' another method of this file, so they can run in any order. The ratio methods read
' maxParticipants, and AdjustWorkshopCapacity passes a new value for it to UpdateMaxParticipants.
Partial Public Class MainWindow

    Private Function GenerateDiversityReport() As String
        ' Generate workshop diversity report
        Dim sb As New Text.StringBuilder
        sb.AppendLine("Workshop Diversity Report")
        ' The third entry counts distinct ThemePreference values, so five participants who share
        ' two themes give 2.
        Dim categories As New Dictionary(Of String, Integer) From {
            {"Themes", GetAvailableThemes().Count},
            {"Templates", workshopTemplates.Count},
            {"ParticipantPreferences", participantList.Select(Function(p) p.ThemePreference).Distinct.Count}
        }
        ' Each entry becomes a "Key: Value" line, for example "Templates: 4".
        categories.ToList.ForEach(Sub(p) sb.AppendLine(p.Key & ": " & p.Value))
        Dim report = sb.ToString
        LogActivity("Diversity Generated", "Generated workshop diversity report")
        Return report
    End Function

    ''' <summary>
    ''' ToDictionary builds a new dictionary that replaces pricingTiers. Each key is kept and its
    ''' value becomes CalculateDiversityFactor(key, old value). Code that still holds the old
    ''' dictionary keeps the old values.
    ''' </summary>
    Private Sub ImplementDiversityPricing()
        ' Implement smart pricing strategy
        pricingTiers = pricingTiers.ToDictionary(Function(p) p.Key, Function(p) CalculateDiversityFactor(p.Key, p.Value))
        DisplayNotification("Smart pricing strategy implemented")
        LogActivity("Pricing Implemented", "Applied smart pricing algorithm")
    End Sub

    Private Function GenerateSupplierDiversityAnalysis() As String
        ' Generate supplier diversity analysis
        Dim sb As New Text.StringBuilder
        sb.AppendLine("Supplier Diversity Analysis")
        Dim data = materialSuppliers.Select(Function(s) New With {.Name = s.Name, .RiskScore = s.RiskScore, .SustainabilityScore = s.Sustainability}).ToList
        ' Only each supplier's name reaches the report, one line per supplier in materialSuppliers
        ' order.
        data.ForEach(Sub(d) sb.AppendLine(d.Name))
        Dim report = sb.ToString
        LogActivity("Supplier Diversity", "Generated supplier diversity analysis")
        Return report
    End Function

    ''' <summary>
    ''' The box is overwritten with the comments of the ten newest records, newest first. With fewer
    ''' than ten records all of them are shown, and with none the box is emptied.
    ''' </summary>
    Private Sub OptimizeFeedbackDisplay()
        ' Optimize feedback display
        feedbackTextBox.Lines = feedbackRecords.OrderByDescending(Function(r) r.SubmissionDate).Take(10).Select(Function(r) r.Comments).ToArray
        DisplayNotification("Feedback display optimized")
        LogActivity("Feedback Displayed", "Optimized feedback display format")
    End Sub

    Private Function GenerateEngagementForecast() As String
        ' Generate participant engagement forecast
        Dim sb As New Text.StringBuilder
        sb.AppendLine("Participant Engagement Forecast")
        ' GroupBy yields only non-empty groups, so Average always has at least one score to work
        ' on.
        Dim forecastData = participantList.GroupBy(Function(p) p.Workshop).Select(Function(g) New With {.Workshop = g.Key, .AverageFeedbackScore = g.Average(Function(p) p.FeedbackScore)}).ToList
        ' One line per distinct workshop, in the order each workshop first appears in
        ' participantList.
        forecastData.ForEach(Sub(f) sb.AppendLine(f.Workshop))
        Dim report = sb.ToString
        LogActivity("Engagement Forecasted", "Generated participant engagement forecast")
        Return report
    End Function

    ''' <summary>
    ''' No feedback records or an empty inventory count as 0. maxParticipants and
    ''' inventoryThreshold must be nonzero: / gives a Double
    ''' infinity or NaN, and Convert.ToDecimal throws an OverflowException on those.
    ''' </summary>
    Private Function EvaluateWorkshopEfficiency() As Decimal
        ' Evaluate workshop efficiency
        Dim metrics As New List(Of Decimal) From {
            Convert.ToDecimal(participantList.Count / maxParticipants),
            Convert.ToDecimal(If(feedbackRecords.Count > 0, feedbackRecords.Average(Function(r) r.Rating), 0) / 5),
            Convert.ToDecimal(If(inventory.Count > 0, inventory.Values.Average, 0) / inventoryThreshold)
        }
        ' Each ratio is capped at 1 before averaging, and negative values are left as they are.
        ' Example: 12 of 10 places gives 1.2, capped to 1. An average rating of 4 gives 0.8. An
        ' inventory average of 5 against a threshold of 10 gives 0.5. The mean is (1 + 0.8 + 0.5)
        ' / 3, about 0.7667, and it is logged and returned as 0.77.
        Dim efficiency = metrics.Select(Function(m, index) Math.Min(m, 1)).Average()
        LogActivity("Efficiency Evaluated", "Workshop efficiency: " & efficiency.ToString("F2"))
        Return Math.Round(efficiency, 2)
    End Function

    Private Sub AutomateSupplierFeedback()
        ' Automate supplier feedback
        Dim tasks = materialSuppliers.Select(Function(s) EngageSupplierAsync(s))
        ' Blocks the calling thread until every supplier task finishes. If any task faults,
        ' WaitAll throws an AggregateException and the notification and log are skipped.
        Task.WaitAll(tasks.ToArray)
        DisplayNotification("Supplier feedback automated")
        LogActivity("Supplier Feedback", "Automated supplier performance feedback")
    End Sub

    Private Function AnalyzeParticipantRetention() As String
        ' Analyze participant retention
        Dim sb As New Text.StringBuilder
        sb.AppendLine("Participant Retention Analysis")
        ' retentionPool is not materialized, so the two queries below each enumerate it.
        ' IsNewEntry and CalculateEngagementScore therefore run twice per participant. With no
        ' participants both totals are 0.
        Dim retentionPool = participantList.Select(Function(p) New With {.IsRepeat = Not p.IsNewEntry(), .FeedbackScore = CalculateEngagementScore(p)})
        sb.AppendLine($"Repeat Participants: {retentionPool.Count(Function(p) p.IsRepeat)}")
        sb.AppendLine($"Retention Feedback: {retentionPool.Sum(Function(p) p.FeedbackScore)}")
        Dim report = sb.ToString
        LogActivity("Retention Generated", "Generated participant retention analysis")
        Return report
    End Function

    Private Sub AdjustWorkshopCapacity()
        ' Dynamically adjust workshop capacity
        Dim DiversityFactor = CalculateCurrentDiversityFactor() * 1.25D
        ' Capacity is maxParticipants times min(2, 1 + 1.25 × factor). Example: a factor of 0.4
        ' gives 1.5, so 20 places become 30. Any factor of 0.8 or more doubles capacity, and a
        ' negative factor shrinks it. Convert.ToInt32 rounds halves to even, so 22.5 becomes 22.
        ' Each call scales whatever maxParticipants holds at that moment.
        Dim newCapacity = Convert.ToInt32(maxParticipants * Math.Min(2, 1 + DiversityFactor))
        UpdateMaxParticipants(newCapacity)
        DisplayNotification("Capacity adjusted to " & newCapacity)
        LogActivity("Capacity Adjusted", "Dynamically adjusted capacity to " & newCapacity)
    End Sub

    Private Function GenerateMaterialSustainabilityAnalysis() As String
        ' Generate material sustainability analysis
        Dim sb As New Text.StringBuilder
        sb.AppendLine("Material Sustainability Analysis")
        Dim data = inventory.Select(Function(i) New With {.Material = i.Key, .SustainabilityScore = i.Value * 0.01D}).ToList
        ' One line per inventory material name. The computed score is not written.
        data.ForEach(Sub(d) sb.AppendLine(d.Material))
        Dim report = sb.ToString
        LogActivity("Sustainability Analyzed", "Generated material sustainability analysis")
        Return report
    End Function

    ''' <summary>
    ''' The grid gets a name-sorted list snapshot with four columns. Later changes to
    ''' participantList do not appear until this runs again.
    ''' </summary>
    Private Sub OptimizeParticipantDisplay()
        ' Optimize participant display
        participantGrid.DataSource = participantList.Select(Function(p) New With {p.Name, p.Email, p.ThemePreference, p.Workshop}).OrderBy(Function(p) p.Name).ToList
        DisplayNotification("Participant display optimized")
        LogActivity("Display Optimized", "Enhanced participant grid display")
    End Sub

    Private Function GenerateSupplierReliabilityForecast() As String
        ' Generate supplier reliability forecast
        Dim sb As New Text.StringBuilder
        sb.AppendLine("Supplier Reliability Forecast")
        ' Sorted by Reliability, highest first. OrderByDescending is stable, so ties keep their
        ' supplier-list order.
        Dim pool = materialSuppliers.OrderByDescending(Function(s) s.Reliability)
        ' Each line reads "Name: reliability", with two decimals.
        pool.ToList.ForEach(Sub(f) sb.AppendLine(f.Name & ": " & f.Reliability.ToString("F2")))
        Dim report = sb.ToString
        LogActivity("Reliability Forecasted", "Generated supplier reliability forecast")
        Return report
    End Function

    Private Sub EnhanceFeedbackInteractivity()
        ' Enhance feedback interactivity
        feedbackTextBox.ReadOnly = False
        feedbackTextBox.BackColor = Color.FromArgb(255, 255, 240)
        DisplayNotification("Feedback interactivity enhanced")
        LogActivity("Feedback Enhanced", "Improved feedback textbox interactivity")
    End Sub

    Private Function GenerateImpactReport() As String
        ' Generate workshop impact report
        Dim sb As New Text.StringBuilder
        sb.AppendLine("Workshop Impact Report")
        sb.AppendLine("Participants Reached: " & participantList.Count)
        ' Reports one terrarium per participant, so this always equals the line above.
        sb.AppendLine("Terrariums Crafted: " & participantList.Count)
        ' Uses the same factor as AdjustWorkshopCapacity, but without the 1.25 scaling.
        sb.AppendLine("Community Impact: " & CalculateCurrentDiversityFactor().ToString("F2"))
        Dim report = sb.ToString
        LogActivity("Impact Generated", "Generated workshop impact report")
        Return report
    End Function

    Private Sub OptimizeWorkshopSchedule()
        ' Optimize workshop schedule
        Dim scheduleEntries = workshopSchedule.ToList
        workshopSchedule.Clear()
        ' Re-adds the same keys and values in their enumerated order, so the set of entries does
        ' not change.
        scheduleEntries.ForEach(Sub(s) workshopSchedule.Add(s.Key, s.Value))
        DisplayNotification("Smart schedule optimization implemented")
        LogActivity("Schedule Optimized", "Applied smart schedule optimization")
    End Sub

    Private Function GenerateParticipantDiversityAnalysis() As String
        ' Generate participant diversity analysis
        Dim sb As New Text.StringBuilder
        sb.AppendLine("Participant Diversity Analysis")
        ' One group per ThemePreference. For example, three participants preferring the same theme
        ' give a line "theme: 3".
        Dim pool = participantList.GroupBy(Function(p) p.ThemePreference).Select(Function(g) New With {.Theme = g.Key, .Count = g.Count})
        pool.ToList.ForEach(Sub(s) sb.AppendLine(s.Theme & ": " & s.Count))
        Dim report = sb.ToString
        LogActivity("Diversity Analyzed", "Generated participant diversity analysis")
        Return report
    End Function

    Private Sub StreamlineInventoryAllocation()
        ' Streamline inventory allocation
        Dim templateMaterialCounts = workshopTemplates.Values.SelectMany(Function(t) t.Materials).GroupBy(Function(m) m).ToDictionary(Function(g) g.Key, Function(g) g.Count)
        ' Overwrites the stock of each counted material with its count and adds materials not yet
        ' stocked. Materials in no template keep their current stock.
        templateMaterialCounts.ToList.ForEach(Sub(a) inventory(a.Key) = a.Value)
        ' Runs after the overwrite so the level check sees the new quantities.
        CheckInventoryLevels()
        DisplayNotification("Inventory allocation streamlined")
        LogActivity("Allocation Streamlined", "Streamlined inventory allocation")
    End Sub

    Private Function GenerateSustainabilityForecast() As String
        ' Generate workshop sustainability forecast
        Dim sb As New Text.StringBuilder
        sb.AppendLine("Workshop Sustainability Forecast")
        ' GetSustainabilityScore is called once per inventory key, though only the material names
        ' are written.
        Dim forecastData = inventory.Select(Function(i) New With {.Material = i.Key, .Sustainability = GetSustainabilityScore(i.Key)}).ToList
        forecastData.ForEach(Sub(f) sb.AppendLine(f.Material))
        Dim report = sb.ToString
        LogActivity("Sustainability Forecasted", "Generated sustainability forecast")
        Return report
    End Function

    Private Sub ProcessDynamicFeedback()
        ' Implement dynamic feedback processing
        Dim highPriority = feedbackRecords.Where(Function(r) r.Rating >= 4).ToList
        ' ForAll may run HighlightFeedback on several thread-pool threads at once, in no set
        ' order, for each record rated 4 or above.
        highPriority.AsParallel.ForAll(Sub(f) HighlightFeedback(f))
        DisplayNotification("Dynamic feedback processing implemented")
        LogActivity("Feedback Processed", "Applied dynamic feedback processing")
    End Sub

    Private Function AnalyzeWorkshopResilience() As String
        ' Analyze workshop resilience
        Dim sb As New Text.StringBuilder
        sb.AppendLine("Workshop Resilience Analysis")
        ' The same rules as in EvaluateWorkshopEfficiency apply here. These
        ' ratios are not capped: 3 suppliers gives 0.60, and 12 of 10 places gives 1.20.
        Dim metrics As New Dictionary(Of String, Decimal) From {
            {"ParticipantBuffer", Convert.ToDecimal(participantList.Count / maxParticipants)},
            {"InventoryBuffer", Convert.ToDecimal(If(inventory.Count > 0, inventory.Values.Average, 0) / inventoryThreshold)},
            {"SupplierRedundancy", Convert.ToDecimal(materialSuppliers.Count / 5)}
        }
        ' Each metric becomes a "Name: value" line with two decimals.
        metrics.ToList.ForEach(Sub(m) sb.AppendLine(m.Key & ": " & m.Value.ToString("F2")))
        Dim report = sb.ToString
        LogActivity("Resilience Analyzed", "Generated workshop resilience analysis")
        Return report
    End Function

    Private Sub OptimizeTemplateDisplay()
        ' Optimize template display
        templateSelector.Items.Clear()
        ' Template keys are added in ascending order of each template's Id.
        workshopTemplates.OrderBy(Function(t) t.Value.Id).ToList.ForEach(Sub(t) templateSelector.Items.Add(t.Key))
        DisplayNotification("Template display optimized")
        LogActivity("Display Optimized", "Enhanced template selector display")
    End Sub

    Private Function GenerateSatisfactionForecast() As String
        ' Generate participant satisfaction forecast
        Dim sb As New Text.StringBuilder
        sb.AppendLine("Participant Satisfaction Forecast")
        ' Every member of a group shares its rating, so each AverageRating equals its key. Ratings
        ' 5, 3, 5 give the lines "5" and "3", in first-seen order.
        Dim forecastData = feedbackRecords.GroupBy(Function(r) r.Rating).Select(Function(g) New With {.Rating = g.Key, .AverageRating = g.Average(Function(r) r.Rating)}).ToList
        forecastData.ForEach(Sub(f) sb.AppendLine(f.Rating))
        Dim report = sb.ToString
        LogActivity("Satisfaction Forecasted", "Generated satisfaction forecast")
        Return report
    End Function

    ''' <summary>
    ''' Changes only the calendar's background and text colors. Its dates and selection are
    ''' untouched.
    ''' </summary>
    Private Sub EnhanceScheduleVisualization()
        ' Enhance schedule visualization
        scheduleCalendar.BackColor = Color.FromArgb(240, 248, 255)
        scheduleCalendar.ForeColor = Color.FromArgb(0, 105, 148)
        DisplayNotification("Schedule visualization enhanced")
        LogActivity("Schedule Visualized", "Improved schedule calendar visualization")
    End Sub

End Class
