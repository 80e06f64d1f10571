Option Strict On

Partial Public Class Form1
    Inherits Form

    Private participantList As List(Of Participant)
    Private inventory As Dictionary(Of String, Integer)
    Private workshopSchedule As SortedList(Of DateTime, String)
    Private feedbackRecords As List(Of FeedbackRecord)
    Private materialSuppliers As List(Of MaterialSupplier)
    Private workshopTemplates As Dictionary(Of String, WorkshopTemplate)

    ' UI Components
    Private participantGrid As DataGridView
    Private inventoryListBox As ListBox
    Private feedbackTextBox As TextBox
    Private templateSelector As ComboBox
    Private logDisplay As RichTextBox

    ' Configuration
    Private maxParticipants As Integer
    Private inventoryThreshold As Integer


    ' Using LINQ to Query and Analyze Participant Data
    ' Calculates and displays participant engagement scores using LINQ queries on feedback and points.
    Private Function ReportEngagementScores() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Participant Engagement Scores")

        For Each participant As Participant In participantList
            ' Matching is an ordinal, case-sensitive substring test, so a name also matches
            ' inside longer words or names. Two matching comments scored 4 and 5 give (4 + 5)
            ' * 10 = 90 points.
            Dim score = feedbackRecords.Where(Function(f) f.Comments.Contains(participant.Name)).Sum(Function(f) f.Rating) * 10
            report.AppendLine($"{participant.Name}: {score} points")
        Next
        Dim reportContent = report.ToString()
        LogActivity("Engagement Scored", "Generated participant engagement scores")
        Return reportContent
    End Function


    Private Sub OptimizeWorkshopFlow()
        ' Select is lazy, so no task starts until ToArray runs. Then one thread-pool task per
        ' scheduled date runs AdvanceWorkshopPlan concurrently. WaitAll blocks the UI thread
        ' until all of them finish and rethrows any failure as an AggregateException.
        Dim tasks = workshopSchedule.Keys.Select(Function(dt) Task.Run(Sub() AdvanceWorkshopPlan(dt)))
        Task.WaitAll(tasks.ToArray())
        NotifyStatus("Workshop flow optimized")
        LogActivity("Flow Optimized", "Streamlined workshop execution flow")
    End Sub


    ' Generates a health report of the workshop.
    Private Function ReportWorkshopHealth() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Workshop Health Report")
        report.AppendLine($"Popularity: {CalculateWorkshopPopularity():F2}")
        ' F2 followed by a literal % does not scale the value. The efficiency figure must
        ' already be a percentage, unlike the P2 fields below.
        report.AppendLine($"Efficiency: {CalculateEfficiencyPercentage():F2}%")
        ' Only the text after the last carriage return of the risk report is shown.
        report.AppendLine($"Risk: {AssessWorkshopRisks().Split(ChrW(13)).Last()}")
        Dim reportContent = report.ToString()
        LogActivity("Health Reported", "Generated workshop health report")
        Return reportContent
    End Function


    ' Dynamically adjusts UI properties based on the number of participants.
    Private Sub AdaptUiToLoad()
        ' Integer times 0.5 is a Double, so an odd cap gives a half threshold. With a cap of
        ' 15 the threshold is 7.5: 8 participants is Crowded and 7 is Normal.
        Dim loadLevel As String = If(participantList.Count > maxParticipants * 0.5, "Crowded", "Normal")
        If loadLevel = "Crowded" Then
            participantGrid.Font = New Font("Arial", 10)
            logDisplay.Font = New Font("Arial", 10)
        Else
            participantGrid.Font = New Font("Arial", 12)
            logDisplay.Font = New Font("Arial", 12)
        End If
        NotifyStatus("Adaptive UI implemented")
        LogActivity("UI Adapted", "Adjusted UI based on participant load")
    End Sub


    Private Function ReportFeedbackTrends() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Feedback Trend Analysis")
        ' The key is the calendar day, so records from the same day with different times share
        ' one row.
        Dim trends = feedbackRecords.GroupBy(Function(f) f.SubmissionDate.Date).Select(Function(g) New With {.Date = g.Key, .AverageRating = g.Average(Function(r) r.Rating)})
        For Each trend In trends.OrderBy(Function(t) t.Date)
            report.AppendLine($"{trend.Date:MM/dd/yyyy}: {trend.AverageRating:F2}/5")
        Next
        Dim reportContent = report.ToString()
        LogActivity("Feedback Trend", "Generated feedback trend analysis")
        Return reportContent
    End Function


    ' Sorting and Material Sourcing
    ' Sorts material sourcing based on the count of materials provided.
    Private Sub OptimizeMaterialSourcing()
        ' Suppliers listing the most materials are sourced first, and ties keep their list
        ' order.
        Dim sortedSuppliers = materialSuppliers.OrderByDescending(Function(s) s.MaterialsProvided.Count).ToList()
        sortedSuppliers.ForEach(AddressOf SourceMaterials)
        DisplayInventory()
        NotifyStatus("Material sourcing optimized")
        LogActivity("Sourcing Optimized", "Prioritized material sourcing")
    End Sub


    Private Function ReportScalability() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Workshop Scalability Assessment")
        report.AppendLine($"Current Capacity: {participantList.Count}/{maxParticipants}")
        report.AppendLine($"Inventory Readiness: {If(IsInventoryReadyForScaling(), "High", "Low")}")
        ' A material listed by several suppliers is counted once per supplier.
        report.AppendLine($"Supplier Capacity: {materialSuppliers.Sum(Function(s) s.MaterialsProvided.Count)} materials")
        Dim reportContent = report.ToString()
        LogActivity("Scalability Assessed", "Generated scalability assessment")
        Return reportContent
    End Function


    ' Automates feedback strategies based on feedback points.
    Private Sub AutomateFeedback()
        Dim feedbackStrategies As New Dictionary(Of Integer, String) From {{5, "Excellent experience!"}, {4, "Great workshop!"}, {3, "Good session."}}
        ' TryGetValue writes into FavoriteTheme by reference, so a hit already stores the
        ' strategy text before the assignment runs. Only 3, 4 and 5 have entries. Any other
        ' value of 3 or more misses, and the write-back sets FavoriteTheme to Nothing.
        participantList.Where(Function(participant) participant.FeedbackPoints >= 3).ToList().ForEach(Sub(participant) If feedbackStrategies.TryGetValue(participant.FeedbackPoints, participant.FavoriteTheme) Then participant.FavoriteTheme = feedbackStrategies(participant.FeedbackPoints))
        NotifyStatus("Feedback automation implemented")
        LogActivity("Feedback Automated", "Applied automated feedback rules")
    End Sub


    ' Assesses risks of suppliers based on the diversity of materials provided.
    Private Function ReportSupplierRisk() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Supplier Risk Assessment")
        For Each supplier In materialSuppliers
            ' Fewer than two materials prints 80%, otherwise 30%. P0 multiplies by 100 and
            ' uses the current culture's percent format.
            Dim risk = If(supplier.MaterialsProvided.Count < 2, 0.8, 0.3)
            report.AppendLine($"{supplier.Name}: {risk:P0} risk")
        Next
        Dim reportContent = report.ToString()
        LogActivity("Supplier Risk", "Generated supplier risk assessment")
        Return reportContent
    End Function


    Private Sub OptimizeInventoryDisplay()
        inventoryListBox.Items.Clear()

        ' Create a new list of KeyValuePair objects sorted by Value in descending order
        Dim sortedInventory As List(Of KeyValuePair(Of String, Integer)) = inventory.OrderByDescending(Function(kvp) kvp.Value).ToList()

        ' Add each item to the inventoryListBox, including a comment on the usage level
        sortedInventory.ForEach(Sub(kvp)
                                     ' Only a count strictly above the threshold is High
                                     ' Usage. A count equal to the threshold shows as Low
                                     ' Usage.
                                     inventoryListBox.Items.Add($"{kvp.Key}: {kvp.Value} {If(kvp.Value > inventoryThreshold, "(High Usage)", "(Low Usage)")}")
                                 End Sub)

        NotifyStatus("Inventory display optimized")

        LogActivity("Display Optimized", "Enhanced inventory display format")
    End Sub


    Private Function ReportSatisfaction() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Participant Satisfaction Report")
        ' Records are grouped by comment text, so each distinct comment counts as one
        ' participant. The result is an average of averages: comment A scored 4 and 5 (4.5)
        ' and comment B scored 3 give 3.75, not the plain mean of 4.0.
        Dim avgSatisfaction = feedbackRecords.GroupBy(Function(f) f.Comments).Select(Function(g) g.Average(Function(f) f.Rating))
        ' An empty feedback list prints 0.00 instead of throwing from Average.
        report.AppendLine($"Average Satisfaction: {If(avgSatisfaction.Any(), avgSatisfaction.Average(), 0):F2}/5")
        ' Only a per-comment average strictly above 4 counts, so an average of exactly 4.0 is
        ' excluded.
        report.AppendLine($"High Satisfaction: {avgSatisfaction.Count(Function(s) s > 4)} participants")
        Dim reportContent = report.ToString()
        LogActivity("Satisfaction Reported", "Generated participant satisfaction report")
        Return reportContent
    End Function


    ' Dynamic Feedback Collection and Display
    Private Sub ShowDynamicFeedback()
        ' Use LINQ to aggregate and format feedback records
        feedbackTextBox.Text = feedbackRecords.Where(Function(f) f.Rating > 3).OrderByDescending(Function(f) f.Rating).Select(Function(f) $"{f.Comments} (Score: {f.Rating})").DefaultIfEmpty("").Aggregate(Function(current, nextFeedback) $"{current}{vbCrLf}{nextFeedback}")
        NotifyStatus("Dynamic feedback implemented")
        LogActivity("Feedback Dynamic", "Applied dynamic feedback display")
    End Sub


    Private Function ReportInnovation() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Workshop Innovation Report")
        report.AppendLine($"Unique Templates: {workshopTemplates.Count}")
        report.AppendLine($"Theme Variety: {GetScheduledThemes().Count}")
        ' Comments differing only in case or spacing count as distinct.
        report.AppendLine($"Feedback Diversity: {feedbackRecords.Select(Function(f) f.Comments).Distinct().Count()}")
        Dim reportContent = report.ToString()
        LogActivity("Innovation Reported", "Generated workshop innovation report")
        Return reportContent
    End Function


    Private Function ReportSupplierEfficiency() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Supplier Efficiency Report")
        For Each supplier In materialSuppliers
            ' Each scheduled workshop orders its template's materials; this is how many of them the
            ' supplier provides, on average.
            Dim avgMaterialsUsed = workshopSchedule.Values.Where(Function(t) workshopTemplates.ContainsKey(t)).Select(Function(t) workshopTemplates(t).Materials.Intersect(supplier.MaterialsProvided).Count()).DefaultIfEmpty().Average()
            report.AppendLine($"{supplier.Name}: {avgMaterialsUsed:F2} materials/order")
        Next
        Dim reportContent = report.ToString()
        LogActivity("Supplier Efficiency", "Generated supplier efficiency report")
        Return reportContent
    End Function
    ' Schedules upcoming workshops only on weekdays by filtering workshop dates.
    Private Sub ScheduleSmartly()
        ' Use the Range LINQ query operator to generate a sequence of dates
        Dim dates = Enumerable.Range(1, 5).Select(Function(i) DateTime.Today.AddDays(i)).Where(Function(d) d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday)
        ' Use ToList to convert dates parameter to a list before calling ForEach
        dates.ToList().ForEach(AddressOf ScheduleWorkshop)
        NotifyStatus("Smart scheduling implemented")
        LogActivity("Scheduling Smart", "Applied smart scheduling algorithm")
    End Sub


    Private Sub OptimizeFeedbackCollection()
        ' Keys match the exact, case-sensitive theme name. Participants with other themes keep
        ' their current engagement score.
        Dim templateRules = New Dictionary(Of String, Integer) From {
            {"Botanical Bliss", 5},
            {"Desert Oasis", 4},
            {"Tropical Paradise", 3}
        }
        Enumerable.Range(0, participantList.Count).ToList().ForEach(Sub(i)
                                    Dim participant = participantList(i)
                                    If participant.FavoriteTheme IsNot Nothing AndAlso templateRules.ContainsKey(participant.FavoriteTheme) Then
                                        participant.EngagementScore = templateRules(participant.FavoriteTheme)
                                        participantList(i) = participant
                                    End If
                                End Sub)

        NotifyStatus("Feedback collection optimized")
        LogActivity("Feedback Optimized", "Enhanced feedback collection process")
    End Sub
    ' Generates a sustainability report for materials based on inventory thresholds.
    Private Function ReportMaterialSustainability() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Material Sustainability Report")
        For Each item In inventory
            ' This uses the same strict comparison as the inventory display, so a count equal
            ' to the threshold scores 40%.
            Dim sustainabilityScore = If(item.Value > inventoryThreshold, 0.9, 0.4)
            report.AppendLine($"{item.Key}: {sustainabilityScore:P0} sustainable")
        Next

        ' Get the generated report as a string
        Dim reportContent = report.ToString()

        ' Log the action of reporting material sustainability
        LogActivity("Sustainability Reported", "Generated material sustainability report")

        ' Return the generated report
        Return reportContent
    End Function


    Private Sub AdaptInventory()
        Dim dynamicInventory = GetInventory()

        dynamicInventory.Keys.ToList().ForEach(Sub(m)
                                                   If dynamicInventory(m) <= inventoryThreshold Then
                                                       dynamicInventory(m) += 5 ' Dynamically adjust inventory based on usage
                                                   End If
                                               End Sub)
        DisplayInventory()
        NotifyStatus("Adaptive inventory implemented")
        LogActivity("Inventory Adapted", "Adjusted inventory adaptively")
    End Sub
    ' Prioritizes feedback by sorting and taking the top 10 entries.
    Private Sub PrioritizeFeedback()
        ' Use LINQ to sort and take the top 10 feedback entries
        Dim prioritizedFeedback = feedbackRecords.OrderByDescending(Function(f) f.Rating).Take(10).ToList()
        ' The top ten were materialized into a list first, so clearing the field does not
        ' empty them. Every record outside the top ten is dropped for good. Equal scores keep
        ' their original order because OrderByDescending is stable.
        feedbackRecords.Clear()
        prioritizedFeedback.ForEach(Sub(f) feedbackRecords.Add(f))
        NotifyStatus("Feedback prioritization implemented")
        LogActivity("Feedback Prioritized", "Prioritized top feedback entries")
    End Sub


    ' Smart Template Selector with Conditional Logic
    Private Sub OptimizeTemplateSelection()
        ' Use LINQ to filter and order workshop templates
        Dim sortedTemplates = workshopTemplates.Where(Function(t) t.Value.Temperature = "Cold").OrderBy(Function(t) t.Value.PreferredTime)
        templateSelector.Items.Clear()
        sortedTemplates.ToList().ForEach(Sub(t) templateSelector.Items.Add(t.Key))
        NotifyStatus("Template selection optimized")
        LogActivity("Template Optimized", "Optimized template selection")
    End Sub


    ' Generates a report analyzing the efficiency and effectiveness of workshops.
    Private Function ReportWorkshopEfficiency() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Workshop Efficiency Report")
        ' The / operator on two Integers yields a Double, so 12 of 20 prints 60.00 %. A zero
        ' cap gives Infinity or NaN rather than an exception.
        report.AppendLine($"Participant Efficiency: {(participantList.Count / maxParticipants):P2}")
        ' An empty inventory prints 0.00 %. An average of
        ' 30 against a threshold of 20 prints 150.00 %.
        report.AppendLine($"Material Efficiency: {(inventory.Values.DefaultIfEmpty().Average() / inventoryThreshold):P2}")
        Dim reportContent = report.ToString()
        LogActivity("Efficiency Reported", "Generated workshop efficiency report")
        Return reportContent
    End Function


    ' Personalized Feedback Based on Real-Time Engagement Scores
    ' Generates personalized feedback for participants based on their engagement scores.
    Private Sub GenerateSmartFeedback()
        ' Each call appends a fresh record for every participant
        ' scoring 4 or more, so repeated calls add repeats.
        Dim smartFeedback = participantList.Where(Function(participant) participant.EngagementScore >= 4).Select(Function(participant) New FeedbackRecord With {.SubmissionDate = DateTime.Now, .Comments = $"Fantastic energy level! Score: {participant.EngagementScore}", .Rating = CInt(participant.EngagementScore)}).ToList()
        smartFeedback.ForEach(Sub(f) Me.feedbackRecords.Add(f))
        NotifyStatus("Smart feedback implemented")
        LogActivity("Smart Feedback", "Generated smart feedback for participants")

    End Sub

    Private Sub LogActivity(ByVal activity As String, ByVal details As String)
        logDisplay.AppendText($"[{DateTime.Now:MM/dd/yyyy HH:mm}] {activity}: {details}{vbCrLf}")
    End Sub

    ' Form1 has no status label, so the latest notice shows in the window's title bar.
    Private Sub NotifyStatus(ByVal message As String)
        Text = message
    End Sub

    Private Sub DisplayInventory()
        inventoryListBox.Items.Clear()
        For Each item In inventory
            inventoryListBox.Items.Add($"{item.Key}: {item.Value}")
        Next
    End Sub

    Private Function GetInventory() As Dictionary(Of String, Integer)
        Return inventory
    End Function

    ' The workshop runs the template picked in the selector. A date already taken keeps its workshop.
    Private Sub ScheduleWorkshop(ByVal workshopDate As DateTime)
        If Not workshopSchedule.ContainsKey(workshopDate) Then
            workshopSchedule.Add(workshopDate, templateSelector.Text)
            LogActivity("Workshop Scheduled", $"New workshop scheduled for {workshopDate:MM/dd/yyyy}")
        End If
    End Sub

    ' Orders 50 units, the main window's order size, of each material the supplier lists that is
    ' below the threshold. A material an earlier supplier restocked is no longer below it.
    Private Sub SourceMaterials(ByVal supplier As MaterialSupplier)
        For Each material In supplier.MaterialsProvided.Where(Function(m) inventory.ContainsKey(m) AndAlso inventory(m) < inventoryThreshold)
            inventory(material) += 50
            LogActivity("Material Order", $"Ordered 50 units of {material} from {supplier.Name}")
        Next
    End Sub

    ' Sets aside one set of the scheduled template's materials per participant. It runs on a pool
    ' thread beside the other dates while the UI thread waits, so it touches no control and holds the
    ' inventory lock.
    Private Sub AdvanceWorkshopPlan(ByVal workshopDate As DateTime)
        Dim template As WorkshopTemplate = Nothing
        If workshopTemplates.TryGetValue(workshopSchedule(workshopDate), template) AndAlso template.Materials IsNot Nothing Then
            SyncLock inventory
                For Each material In template.Materials.Where(Function(m) inventory.ContainsKey(m))
                    inventory(material) = Math.Max(0, inventory(material) - participantList.Count)
                Next
            End SyncLock
        End If
    End Sub

    ' The main window's weighting: the fill rate once, feedback per participant twice and scheduled
    ' workshops per ten three times.
    Private Function CalculateWorkshopPopularity() As Double
        Dim score = participantList.Count / maxParticipants + 2 * feedbackRecords.Count / Math.Max(1, participantList.Count) + 3 * workshopSchedule.Count / 10.0
        Return Math.Round(score, 2)
    End Function

    ' A percentage: the mean of the fill rate, the average stock against the threshold and the
    ' average rating out of 5. An empty inventory or feedbackRecords counts as 0.
    Private Function CalculateEfficiencyPercentage() As Double
        Dim metrics = {participantList.Count / maxParticipants, inventory.Values.DefaultIfEmpty().Average() / inventoryThreshold, feedbackRecords.DefaultIfEmpty().Average(Function(f) f.Rating) / 5}
        Return Math.Round(metrics.Average() * 100, 2)
    End Function

    ' The lines are joined with vbCrLf on every platform, so the text after the last carriage
    ' return, all that the health report shows, is the overall line.
    Private Function AssessWorkshopRisks() As String
        Dim risks As New Dictionary(Of String, Double) From {
            {"Low Inventory", If(inventory.Values.Any(Function(v) v < inventoryThreshold), 0.8, 0.1)},
            {"Overcapacity", If(participantList.Count > maxParticipants * 0.9, 0.7, 0.2)},
            {"Low Feedback", If(feedbackRecords.Count < participantList.Count, 0.6, 0.1)}
        }
        Dim lines As New List(Of String) From {"Workshop Risk Assessment"}
        lines.AddRange(risks.Select(Function(r) $"{r.Key}: {r.Value:P0} risk"))
        lines.Add($"Overall Risk: {risks.Values.Average():P0}")
        Return String.Join(vbCrLf, lines)
    End Function

    ' Ready when every material is above the threshold, the level the inventory display calls High.
    Private Function IsInventoryReadyForScaling() As Boolean
        Return inventory.Values.All(Function(v) v > inventoryThreshold)
    End Function

    ' The themes of the scheduled workshops, each once. The caller counts them.
    Private Function GetScheduledThemes() As List(Of String)
        Return workshopSchedule.Values.Distinct().ToList()
    End Function

End Class
