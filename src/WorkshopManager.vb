' Keeps a workshop's participants, stock, price tiers, feedback, suppliers, templates and session
' logs in shared fields, and builds text reports, console notices and in-place adjustments from
' them. Each feature method ends by calling LogActivity, which appends a SessionLog to
' sessionLogs. Several reports then count those logs by searching their Details text for supplier
' or material names, so what one method logs feeds what another counts. Status notices go through
' UpdateWorkshopStatus to the console. Inventory changes are followed by a list box refresh, and a
' background thread reads participantList and inventory once a minute.
Imports System.Threading

Partial Public Class WorkshopManager

    Dim participantList As List(Of Participant)
    ''' <summary>
    ''' Material name to units in stock; the top-up methods raise these values in place, and the
    ''' trend and efficiency reports walk its keys.
    ''' </summary>
    Dim inventory As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Tier name to price; CalculateExpectedRevenue reads the "Standard" key, so that key must
    ''' exist when revenue is computed.
    ''' </summary>
    Dim pricingTiers As Dictionary(Of String, Decimal)
    Dim feedbackRecords As List(Of FeedbackRecord)
    Dim materialSuppliers As List(Of MaterialSupplier)
    Dim workshopTemplates As Dictionary(Of String, WorkshopTemplate)
    ''' <summary>
    ''' Shared journal appended by LogActivity, RegisterActivity and EnhanceInventoryTracking;
    ''' supplier and material reports count entries by substring search of Details.
    ''' </summary>
    Dim sessionLogs As List(Of SessionLog)
    ''' <summary>
    ''' Divisor for occupancy in the benchmark, pricing and monitor; VB's "/" on Integers gives a
    ''' Double, so a zero here yields infinity or NaN rather than a DivideByZeroException.
    ''' </summary>
    Dim maxParticipants As Integer
    ''' <summary>
    ''' Low-stock floor: items below it are topped up to it and listed by the monitor, and it
    ''' divides the average stock in the benchmark.
    ''' </summary>
    Dim inventoryThreshold As Integer

    ''' <summary>
    ''' One block per participant; the Feedback line prints True or False depending on whether any
    ''' record carries that participant's ID.
    ''' </summary>
    Private Function GenerateParticipantJourneyMap() As String
        Dim journeyMap As New System.Text.StringBuilder()
        journeyMap.AppendLine("Participant Journey Map")
        For Each participant As Participant In participantList
            journeyMap.AppendLine($"{participant.Name}:")
            journeyMap.AppendLine($" - Registered: {participant.RegisteredDate:MM/dd/yyyy}")
            journeyMap.AppendLine($" - Theme: {participant.ThemePreference}")
            journeyMap.AppendLine($" - Paid: {participant.PaymentStatus}")
            journeyMap.AppendLine($" - Feedback: {feedbackRecords.Any(Function(f) f.ParticipantID = participant.ID)}")
        Next
        Dim report As String = journeyMap.ToString()
        LogActivity("Journey Mapped", "Generated participant journey map")
        Return report
    End Function

    ''' <summary>
    ''' Each rating is weighted by itself, giving sum(r²)/sum(r): ratings 2 and 4 give (4+16)/6 =
    ''' 3.33 rather than the plain mean of 3. With no feedback both sums are 0 and the Double result
    ''' is NaN.
    ''' </summary>
    Private Sub OptimizeFeedbackRating()
        Dim weightedFeedback = feedbackRecords.Select(Function(f) New With {Key .Feedback = f, Key .Weight = CType(f.Rating, Double)})
        Dim optimizedRating As Double = weightedFeedback.Sum(Function(entry) entry.Feedback.Rating * entry.Weight) / weightedFeedback.Sum(Function(entry) entry.Weight)
        UpdateWorkshopStatus($"Optimized feedback average: {optimizedRating:F2}/5")
        LogActivity("Feedback Optimized", $"Calculated optimized feedback: {optimizedRating:F2}")
    End Sub

    ''' <summary>
    ''' Compares three measured ratios with fixed targets; P2 multiplies by 100, so 12 of 20
    ''' participants prints 60.00% against 80.00%.
    ''' </summary>
    Private Function GenerateWorkshopBenchmark() As String
        Dim benchmark As New System.Text.StringBuilder()
        benchmark.AppendLine("Workshop Benchmark Report")
        ' The feedback target is a score out of 5 printed with F2, while the other two are
        ' fractions printed as percentages.
        Dim idealMetrics As New Dictionary(Of String, Double) From {
            {"Participant Engagement", 0.8},
            {"Feedback Score", 4.0},
            {"Material Efficiency", 0.9}
        }
        benchmark.AppendLine($"Engagement: {(participantList.Count / maxParticipants):P2} vs {idealMetrics("Participant Engagement"):P2}")
        benchmark.AppendLine($"Feedback: {feedbackRecords.DefaultIfEmpty().Average(Function(f) f.Rating):F2} vs {idealMetrics("Feedback Score"):F2}")
        ' An empty inventory, like no feedback, reports 0. The Integer values
        ' average to a Double, so there is no truncation.
        benchmark.AppendLine($"Material: {(inventory.Values.DefaultIfEmpty().Average() / inventoryThreshold):P2} vs {idealMetrics("Material Efficiency"):P2}")
        Dim report As String = benchmark.ToString()
        LogActivity("Benchmark Generated", "Generated workshop benchmark")
        Return report
    End Function

    Private Sub PredictWorkshopScheduling()
        ' Seven dates a week apart, from seven to 49 days after now; they are only printed, never
        ' stored.
        Dim predictedDates As IEnumerable(Of Date) = Enumerable.Range(1, 7).Select(Function(i) DateTime.Now.AddDays(i * 7))
        predictedDates.ToList().ForEach(Sub([date]) Console.WriteLine($"Predicted Workshop Date: {[date]:MM/dd/yyyy}"))
        UpdateWorkshopStatus($"Predictive scheduling implemented")
        LogActivity("Scheduling Predicted", "Added predicted workshop dates")
    End Sub

    ''' <summary>
    ''' A log counts toward a material when its Details contains the name as a case-sensitive
    ''' substring, so "Moss" also matches "Mossy". Each inventory snapshot names every material,
    ''' adding one to each count. Output is sorted from most to fewest matches.
    ''' </summary>
    Private Function AnalyzeMaterialUsageTrends() As String
        Dim usageTrends As New System.Text.StringBuilder()
        usageTrends.AppendLine("Material Usage Trend Analysis")
        Dim materials As Dictionary(Of String, Integer) = inventory.Keys.ToDictionary(
        Function(material) material,
        Function(material) sessionLogs.AsEnumerable().Count(Function(log) log.Details.Contains(material)))
        For Each material In materials.OrderByDescending(Function(entry) entry.Value)
            usageTrends.AppendLine($"{material.Key}: {material.Value} logged activities")
        Next
        Dim report As String = usageTrends.ToString()
        LogActivity("Material Trend", "Generated material usage trend")
        Return report
    End Function

    Private Sub EnhanceInventoryTracking()
        ' Details holds "name: qty" pairs joined by "; ", which is what lets the trend report find
        ' material names; LogActivity then adds a second entry for the same call.
        sessionLogs.Add(New SessionLog With {
            .SessionDate = DateTime.Now,
            .Activity = "Inventory Snapshot",
            .Details = String.Join("; ", inventory.Select(Function(entry) $"{entry.Key}: {entry.Value}")),
            .UserID = Environment.UserName
        })
        UpdateWorkshopStatus($"Inventory tracking enhanced")
        LogActivity("Inventory Tracked", "Captured inventory snapshot")
    End Sub

    Private Function GenerateSupplierPerformanceReport() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Supplier Performance Report")
        For Each supplier In materialSuppliers
            ' Orders are logged as the main window logs them: "Material Order", naming the supplier.
            Dim ordersProcessed As Integer = sessionLogs.AsEnumerable().Count(Function(log) log.Activity = "Material Order" AndAlso log.Details.Contains(supplier.Name))
            report.AppendLine($"{supplier.Name}: {ordersProcessed} orders")
        Next
        Dim output As String = report.ToString()
        LogActivity("Supplier Performance", "Generated supplier performance report")
        Return output
    End Function

    Private Sub SendSmartNotifications()
        ' The Select is lazy: no task starts until ToArray runs it once. Each task prints and
        ' sleeps 500 ms on the thread pool, so given enough pool threads the wait is about half a
        ' second in total. With no participants, WaitAll receives an empty array and returns at
        ' once.
        Dim notifications As IEnumerable(Of Task) = participantList.Select(Function(participant) Task.Run(Sub()
                                                                                                              Console.WriteLine($"Sending smart notification to {participant.Name}: [Custom Notification Logic]")
                                                                                                              Thread.Sleep(500)
                                                                                                          End Sub))
        Task.WaitAll(notifications.ToArray())
        UpdateWorkshopStatus($"Smart notifications sent")
        LogActivity("Notifications Sent", "Sent targeted participant notifications")
    End Sub

    Private Function GenerateWorkshopROIAnalysis() As String
        Dim roi As New System.Text.StringBuilder()
        roi.AppendLine("Workshop ROI Analysis")
        ' Cost is the summed base cost of all templates times the head count: templates costing 20
        ' and 30 with 10 participants give 500. With Standard at 80, revenue is 800 and ROI is
        ' (800 − 500) / 500 × 100 = 60%.
        Dim cost As Decimal = workshopTemplates.Sum(Function(template) template.Value.CalculateBaseCost()) * participantList.Count
        Dim revenue As Decimal = CalculateExpectedRevenue()
        ' With no participants or zero-cost templates the cost is 0, and the If reports 0% instead
        ' of dividing.
        Dim roiPercentage As Decimal = If(cost > 0, ((revenue - cost) / cost) * 100, 0)

        ' The first "$" is a literal dollar sign before the interpolation hole.
        roi.AppendLine($"Investment: ${cost:F2}")
        roi.AppendLine($"Revenue: ${revenue:F2}")
        roi.AppendLine($"ROI: {roiPercentage:F2}%")

        Dim report As String = roi.ToString()
        LogActivity("ROI Generated", "Generated workshop ROI analysis")
        Return report
    End Function

    Private Function PerformSentimentAnalysis() As String
        Dim sentimentReport As New System.Text.StringBuilder()
        sentimentReport.AppendLine("Feedback Sentiment Analysis")
        ' "positive" is tested first, so a comment containing both words counts as Positive. The
        ' test is case-sensitive, so "Positive" with a capital counts as Neutral. Only categories
        ' that occur get a line.
        Dim sentiments As Dictionary(Of String, Integer) = feedbackRecords.Select(Function(f) f.Comments).GroupBy(Function(comment) If(comment.Contains("positive"), "Positive", If(comment.Contains("negative"), "Negative", "Neutral"))).ToDictionary(Function(group) group.Key, Function(group) group.Count())
        For Each sentiment In sentiments
            sentimentReport.AppendLine($"{sentiment.Key}: {sentiment.Value} responses")
        Next
        Dim report As String = sentimentReport.ToString()
        LogActivity("Sentiment Analyzed", "Generated feedback sentiment analysis")
        Return report
    End Function

    Private Sub ApplyAdaptivePricing()
        ' As in the main window, each tier rises with the share of places taken, by 15% when full.
        pricingTiers = pricingTiers.ToDictionary(Function(tier) tier.Key, Function(tier) tier.Value * CDec(1 + participantList.Count / maxParticipants * 0.15))
        UpdateWorkshopStatus($"Adaptive pricing implemented")
        LogActivity("Pricing Adapted", "Applied adaptive pricing model")
    End Sub

    Private Function AnalyzeWorkshopTimeline() As String
        Dim timeline As New System.Text.StringBuilder()
        timeline.AppendLine("Workshop Timeline Analysis")
        ' SessionDate comes from DateTime.Now with the time of day, so logs group together only
        ' when their timestamps are exactly equal.
        Dim timelineEvents = sessionLogs.GroupBy(Function(log) log.SessionDate).Select(Function(group) New With {Key .SessionDate = group.Key, Key .Activities = group.Select(Function(log) log.Activity)})
        Dim report As String = timeline.ToString()
        LogActivity("Timeline Analyzed", "Generated workshop timeline analysis")
        Return report
    End Function

    Private Sub EnhanceParticipantResponsiveness()
        Dim participantActivity As New Dictionary(Of String, List(Of String))
        ' The dictionary indexer overwrites on a repeated ID instead of throwing, but
        ' RegisterActivity still logs one "Logged In" entry for each list entry.
        participantList.ForEach(Sub(participant)
                                    participantActivity(participant.ID) = New List(Of String)()
                                    RegisterActivity(participant.ID, "Logged In")
                                End Sub)
        UpdateWorkshopStatus($"Participant tracking enhanced")
        LogActivity("Tracking Enhanced", "Improved participant activity tracking")
    End Sub

    Private Function GenerateMaterialEfficiencyReport() As String
        Dim efficiencyReport As New System.Text.StringBuilder()
        efficiencyReport.AppendLine("Material Efficiency Report")
        For Each material In inventory
            ' Math.Max keeps the divisor at least 1: 45 units for 12 participants gives 3.75, and
            ' with no participants the full stock is shown.
            Dim unitsPerParticipant As Double = material.Value / Math.Max(1, participantList.Count)
            efficiencyReport.AppendLine($"{material.Key}: {unitsPerParticipant:F2} units/participant")
        Next
        Dim report As String = efficiencyReport.ToString()
        LogActivity("Efficiency Reported", "Generated material efficiency report")
        Return report
    End Function

    Private Sub InitiateWorkshopRealTimeMonitoring()
        Dim monitorThread As New Thread(AddressOf MonitorWorkshop)
        ' A background thread does not keep the process alive at exit. Each call starts another
        ' monitor, so two calls print twice a minute.
        monitorThread.IsBackground = True
        monitorThread.Start()
        UpdateWorkshopStatus($"Real-time monitoring implemented")
        LogActivity("Monitoring Started", "Initiated real-time workshop monitoring")
    End Sub

    Private Sub OptimizeSupplierSelection()
        ' Sort materialSuppliers collection based on their ratings in descending order
        Dim sortedSuppliers = materialSuppliers _
            .Select(Function(supplier) New With {Key supplier, Key supplier.Rating}) _
            .OrderByDescending(Function(entry) entry.Rating).ToList()

        ' Clear the current list
        materialSuppliers.Clear()

        ' Add the top 3 suppliers with the highest ratings back to the materialSuppliers list
        sortedSuppliers.Take(3).ToList().ForEach(Sub(entry)
                                                     ' Fewer than three suppliers are all kept. "Key
                                                     ' supplier" names the property after the variable,
                                                     ' and VB matches Supplier case-insensitively.
                                                     materialSuppliers.Add(entry.Supplier)
                                                 End Sub)

        ' Update the workshop status
        UpdateWorkshopStatus($"Supplier selection optimized")
        LogActivity("Supplier Optimized", "Selected top-performing suppliers")
    End Sub

    Private Sub ImplementFeedbackLoop()
        ' Strictly below 3, so a 3 gets no follow-up; a participant with several low records gets
        ' one console line per record.
        Dim lowRatedFeedbacks As IEnumerable(Of FeedbackRecord) = feedbackRecords.Where(Function(r) r.Rating < 3)
        lowRatedFeedbacks.ToList().ForEach(Sub(feedback)
                                               Console.WriteLine($"Initiating follow-up for {feedback.ParticipantID}")
                                           End Sub)
        UpdateWorkshopStatus($"Feedback loop implemented")
        LogActivity("Feedback Loop", "Initiated follow-up for low-rated feedback")
    End Sub

    Private Function GenerateInventoryForecast() As String
        Dim forecast As New System.Text.StringBuilder()
        forecast.AppendLine("Inventory Forecast")
        ' Entries print in the dictionary's order, which follows the first template that needs
        ' each material.
        Dim forecastedItems As Dictionary(Of String, Integer) = PredictInventoryNeeds()
        For Each item As KeyValuePair(Of String, Integer) In forecastedItems
            forecast.AppendLine($"{item.Key}: {item.Value} units needed")
        Next
        Dim report As String = forecast.ToString()
        LogActivity("Inventory Forecast", "Generated inventory forecast")
        Return report
    End Function

    Private Function GenerateParticipantFeedbackMap() As String
        Dim feedbackMap As New System.Text.StringBuilder()
        feedbackMap.AppendLine("Participant Feedback Map")
        For Each participant As Participant In participantList
            ' Only the first record for a participant is used; any later ratings from the same
            ' participant are ignored.
            Dim feedback = feedbackRecords.FirstOrDefault(Function(f) f.ParticipantID = participant.ID)
            feedbackMap.AppendLine($"{participant.Name}: {If(feedback.ParticipantID IsNot Nothing, feedback.Rating, "No Feedback")}")
        Next
        Dim report As String = feedbackMap.ToString()
        LogActivity("Feedback Map", "Generated participant feedback map")
        Return report
    End Function

    Private Sub DynamicWorkshopTemplates()
        ' ToDictionary copies the custom templates before Clear; a lazy Where would read the
        ' emptied dictionary.
        Dim customTemplates = workshopTemplates.Where(Function(template) template.Value.IsCustomTemplate).ToDictionary(Function(t) t.Key, Function(t) t.Value)

        ' Clear and refill workshopTemplates with the popular templates
        workshopTemplates.Clear()
        customTemplates.ToList().ForEach(Sub(template)
                                              workshopTemplates(template.Key) = template.Value
                                          End Sub)

        ' Restores the standard templates after the non-custom ones were dropped.
        LoadWorkshopTemplates()
        UpdateWorkshopStatus($"Dynamic templates implemented")
        LogActivity("Templates Dynamic", "Adjusted templates based on popularity")
    End Sub

    Private Function ReportSupplierEngagement() As String
        Dim engagementReport As New System.Text.StringBuilder()
        engagementReport.AppendLine("Supplier Engagement Report")
        For Each supplier In materialSuppliers
            ' Any activity counts here, including orders and inventory snapshots that name the
            ' supplier, so this is at least the order count in the performance report for the same
            ' logs.
            Dim interactionsCount As Integer = sessionLogs.AsEnumerable().Count(Function(log) log.Details.Contains(supplier.Name))
            engagementReport.AppendLine($"{supplier.Name}: {interactionsCount} interactions")
        Next
        Dim report As String = engagementReport.ToString()
        LogActivity("Supplier Engagement", "Generated supplier engagement report")
        Return report
    End Function

    Private Sub EnforceSmartInventory()
        ' Filter items in the inventory based on current quantity and inventory threshold
        Dim lowStockItems = inventory.Where(Function(entry) entry.Value < inventoryThreshold).ToDictionary(Function(item) item.Key, Function(item) item.Value)

        lowStockItems.Keys.ToList().ForEach(Sub(item)
                                                   ' Every listed value is below the threshold, so
                                                   ' Math.Max always yields the threshold; the keys
                                                   ' were copied first, so writing inventory here does
                                                   ' not disturb the loop.
                                                   inventory(item) = Math.Max(inventory(item), inventoryThreshold)
                                               End Sub)

        ' Finds nothing left below the threshold after the loop above, but still refreshes the
        ' list box.
        RebalanceInventory()

        UpdateWorkshopStatus($"Smart inventory implemented")
        LogActivity("Smart Inventory", "Adjusted inventory based on demand forecast")
    End Sub

    Private Sub LogActivity(ByVal activity As String, ByVal details As String)
        ' UserID is the operating-system account, whereas RegisterActivity records the
        ' participant's ID.
        sessionLogs.Add(New SessionLog With {
            .SessionDate = DateTime.Now,
            .Activity = activity,
            .Details = details,
            .UserID = Environment.UserName
        })
    End Sub

    ' The manager has no status label, so the status goes to the console like its other notices.
    Private Sub UpdateWorkshopStatus(ByVal message As String)
        Console.WriteLine($"Workshop Status: {message}")
    End Sub

    Private Sub RefreshInventoryDisplay()
        ' Rebuilt from scratch so removed or changed items never leave stale lines; lines follow
        ' the dictionary's enumeration order.
        inventoryListBox.Items.Clear()
        For Each item In inventory
            inventoryListBox.Items.Add($"{item.Key}: {item.Value}")
        Next
    End Sub

    ' Logged under the participant's ID, so an activity can be traced to who did it.
    Private Sub RegisterActivity(ByVal participantID As String, ByVal activity As String)
        ' Details embeds the participant ID, so the substring counts in the supplier and material
        ' reports also match an entry whose ID contains one of those names.
        sessionLogs.Add(New SessionLog With {
            .SessionDate = DateTime.Now,
            .Activity = activity,
            .Details = $"Participant {participantID}: {activity}",
            .UserID = participantID
        })
    End Sub

    ' Every registered participant is expected to pay the Standard tier.
    Private Function CalculateExpectedRevenue() As Decimal
        ' For example, 12 participants at a Standard price of 80 give 960; ApplyAdaptivePricing
        ' raises this price, so revenue follows occupancy.
        Return participantList.Count * pricingTiers("Standard")
    End Function

    ' Each template a participant may build needs its materials once per participant and level of
    ' complexity, as the main window estimates them.
    Private Function PredictInventoryNeeds() As Dictionary(Of String, Integer)
        ' Materials shared by templates add up: with 10 participants, a material in a level-1 and
        ' a level-2 template needs 10×1 + 10×2 = 30 units.
        Dim needs As New Dictionary(Of String, Integer)
        For Each template In workshopTemplates.Values
            For Each material In template.MaterialNeeds
                ' Seeding 0 is needed because += on a missing key would throw
                ' KeyNotFoundException.
                If Not needs.ContainsKey(material) Then needs(material) = 0
                needs(material) += participantList.Count * template.ComplexityLevel
            Next
        Next
        Return needs
    End Function

    ' Puts back the standard templates; a kept template of the same name stays as it is.
    Private Sub LoadWorkshopTemplates()
        Dim standardTemplates As New List(Of WorkshopTemplate) From {
            New WorkshopTemplate With {.TemplateName = "Botanical Bliss", .Materials = New List(Of String) From {"Glass Container", "Succulents", "Moss"}, .ComplexityLevel = 1, .Instructions = "Layer moss, add succulents, seal container", .EstimatedTimeMinutes = 60},
            New WorkshopTemplate With {.TemplateName = "Desert Oasis", .Materials = New List(Of String) From {"Glass Container", "Pebbles", "Succulents"}, .ComplexityLevel = 2, .Instructions = "Arrange pebbles, plant succulents, add sand", .EstimatedTimeMinutes = 75}
        }
        For Each template In standardTemplates
            If Not workshopTemplates.ContainsKey(template.TemplateName) Then workshopTemplates(template.TemplateName) = template
        Next
    End Sub

    ' Tops up every item below the threshold to the threshold. The items are copied first because
    ' the loop writes to inventory.
    Private Sub RebalanceInventory()
        For Each item In inventory.Where(Function(entry) entry.Value < inventoryThreshold).ToList()
            inventory(item.Key) = inventoryThreshold
        Next
        ' Called only after the top-up loop, so the list box shows the raised values.
        RefreshInventoryDisplay()
    End Sub

    ' The themes the participants have chosen, each once.
    Private Function GetWorkshopThemes() As List(Of String)
        ' Null and empty themes are dropped; Distinct compares case-sensitively, so "Desert" and
        ' "desert" both appear.
        Return participantList.Select(Function(p) p.ThemePreference).Where(Function(theme) Not String.IsNullOrEmpty(theme)).Distinct().ToList()
    End Function

    ' Runs until the program ends: every minute it reports how full the workshop is and which
    ' materials are below the threshold, on the console like the manager's other notices.
    Private Sub MonitorWorkshop()
        ' The loop has no exit; it stops only when the process ends, since the thread is a
        ' background thread.
        Do
            ' The low-stock list is recomputed each pass and prints empty when nothing is below
            ' the threshold.
            UpdateWorkshopStatus($"Monitoring: {participantList.Count}/{maxParticipants} participants, low stock: {String.Join(", ", inventory.Where(Function(entry) entry.Value < inventoryThreshold).Select(Function(entry) entry.Key))}")
            Thread.Sleep(TimeSpan.FromMinutes(1))
        Loop
    End Sub

End Class
