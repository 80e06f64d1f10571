' Builds text reports and numeric scores from the window's shared collections (feedbackRecords,
' participantList, inventory, materialSuppliers, workshopSchedule), and runs actions that change
' those collections or start background work. Report functions fill a StringBuilder with a heading
' and one line per item, call LogActivity and return the text; none of them shows a notification.
' Each Sub ends by calling DisplayNotification and then LogActivity. Some methods spread work over
' thread-pool threads, and anything that touches the UI is handed to the UI thread through
' mainForm.BeginInvoke. The methods do not call each other, so they can run in any order.
Partial Public Class MainWindow

    Private Function PredictWorkshopTrend() As String
        Dim trendReport As New System.Text.StringBuilder()
        trendReport.AppendLine("Workshop Trend Prediction")
        ' Keeps only feedback submitted strictly after the moment 30 days before now, measured
        ' from the current time rather than midnight.
        Dim recentFeedback = feedbackRecords.Where(Function(f) f.SubmissionDate > DateTime.Now.AddDays(-30))
        ' Lines are written oldest first, and each score is rounded to two decimals, so 0.456
        ' prints as 0.46.
        recentFeedback.OrderBy(Function(f) f.SubmissionDate).ToList().ForEach(Sub(f)
                                                                              Dim trend = CalculateTrendScore(f)
                                                                              trendReport.AppendLine($"Feedback ID: {f.Id}, Trend Score: {trend:F2}")
                                                                          End Sub)
        Dim result = trendReport.ToString()
        LogActivity("Trends Predicted", "Generated workshop trend prediction")
        Return result
    End Function

    Private Sub OptimizeSupplierCoordination()
        ' ValidateSupplier runs on the calling thread while ToArray enumerates the query, and each
        ' supplier that passes gets its own pool task.
        Dim optimizationTasks = materialSuppliers _
        .Where(Function(supplier) ValidateSupplier(supplier)) _
        .Select(Function(supplier) Task.Run(Sub() OptimizeSupplier(supplier)))
        ' Blocks until every task has finished, so the notification only follows complete work. An
        ' exception in any task surfaces here and stops the notification and the log. With no
        ' valid suppliers the array is empty and WaitAll returns at once.
        Task.WaitAll(optimizationTasks.ToArray())
        DisplayNotification("Supplier coordination optimized")
        LogActivity("Supplier Optimized", "Enhanced supplier coordination")
    End Sub

    Private Function CalculatePerformanceMetrics() As String
        Dim metricsReport As New System.Text.StringBuilder()
        metricsReport.AppendLine("Workshop Performance Metrics")
        ' Each metric is a delegate, so its value is computed only when the loop below invokes it.
        Dim performanceMetrics = New Dictionary(Of String, Func(Of Decimal)) From {
            {"Engagement", AddressOf GetOccupancyRate},
            {"Satisfaction", AddressOf GetAverageRatingRatio},
            {"ResourceEfficiency", AddressOf CalculateInventoryEfficiency}
        }
        performanceMetrics.ToList().ForEach(Sub(m)
                                                          Dim value = m.Value.Invoke()
                                                          ' P2 multiplies by 100, so a value of 0.756 prints
                                                          ' as 75.60%.
                                                          metricsReport.AppendLine($"{m.Key}: {value:P2}")
                                                      End Sub)
        Dim result = metricsReport.ToString()
        LogActivity("Metrics Generated", "Generated workshop performance metrics")
        Return result
    End Function

    Private Sub EnhanceScheduleFlexibility()
        ' Only dates later than now are taken, in ascending order. ToList copies the keys first,
        ' so the loop does not enumerate workshopSchedule while the updates run.
        Dim futureSchedules = workshopSchedule.Keys.Where(Function(d) d > DateTime.Now).OrderBy(Function(d) d)
        futureSchedules.ToList().ForEach(Sub(d)
                                             UpdateSchedule(d, "Tentatively Scheduled")
                                             ' Wait blocks for each date in turn, so the dates are
                                             ' updated one after another.
                                             UpdateScheduleAsync(d, "Tentatively Scheduled").Wait()
                                         End Sub)
        DisplayNotification("Schedule flexibility enhanced")
        LogActivity("Schedule Enhanced", "Marked future schedules as flexible")
    End Sub

    Private Function CalculateParticipantLoyalty() As Decimal
        ' Each participant's loyalty is the number of feedback records carrying that participant's
        ' ID.
        Dim loyaltySource = participantList.Select(Function(pt) New With {.Loyalty = feedbackRecords.Where(Function(f) f.ParticipantID = pt.ID).Count})
        ' The guard keeps Average off an empty list, where it would throw. For example, three
        ' participants with 2, 0 and 1 records give an average of 1.00.
        Dim loyaltyCalculated = If(participantList.Count > 0, loyaltySource.Average(Function(pt) pt.Loyalty), 0)
        LogActivity("Loyalty Calculated", $"Participant loyalty: {loyaltyCalculated:F2}")
        Return Math.Round(loyaltyCalculated, 2)
    End Function

    Private Sub MonitorInventoryStatus()
        ' Checks the stock every minute. The check shows its alert, so it runs on the UI thread,
        ' once the window exists.
        Dim monitor = New Threading.Thread(Sub()
                                               ' The loop never exits. Because the thread is a
                                               ' background thread, it does not keep the process
                                               ' alive at shutdown.
                                               Do
                                                   ' A tick that comes before the handle exists is
                                                   ' skipped, not queued, and the next check follows a
                                                   ' full 60-second wait.
                                                   If mainForm.IsHandleCreated Then mainForm.BeginInvoke(Sub() CheckInventoryLevels())
                                                   Threading.Thread.Sleep(60000)
                                               Loop
                                           End Sub)
        monitor.IsBackground = True
        ' Each call starts another monitoring thread.
        monitor.Start()
        DisplayNotification("Inventory monitoring automated")
        LogActivity("Monitoring Started", "Initiated automated inventory monitoring")
    End Sub

    ' Calculates the sustainability index of the workshop
    Private Function CalculateSustainabilityIndex() As String
        Dim sustainabilityReport As New System.Text.StringBuilder()
        sustainabilityReport.AppendLine("Workshop Sustainability Index")

        Dim sustainabilityMetrics As New Dictionary(Of String, Decimal)()

        ' Each entry is written as its key and its value in percent, so 0.25 prints as 25.00%.
        sustainabilityMetrics.ToList().ForEach(Sub(m) sustainabilityReport.AppendLine($"{m.Key}: {m.Value:P2}"))

        Dim result = sustainabilityReport.ToString()
        LogActivity("Sustainability Indexed", "Generated sustainability index")
        Return result
    End Function

    ' Allocates themes dynamically to vary workshop content
    Private Sub AllocateDynamicThemes()
        ' Counts participants per preferred theme. Only the keys are used below, to find themes
        ' that nobody prefers yet.
        Dim existingThemes = participantList _
        .GroupBy(Function(pt) pt.ThemePreference) _
        .ToDictionary(Function(pt) pt.Key, Function(pt) pt.Count())

        ' Except also removes duplicates, so each unused theme is handed out at most once.
        Dim availableThemes = GetAvailableThemes().Except(existingThemes.Keys).ToList()

        ' Only the first five participants in list order are considered. With two unused themes,
        ' only the first two of them change.
        participantList.Take(5).ToList().ForEach(Sub(pt)
                                                     If availableThemes.Any() Then
                                                         pt.ThemePreference = availableThemes.First()
                                                         ' Stores the updated participant back at the
                                                         ' position of the first entry with the same ID.
                                                         participantList(participantList.FindIndex(Function(p) p.ID = pt.ID)) = pt
                                                         ' Removing the first theme makes the next
                                                         ' participant get the following theme.
                                                         availableThemes.RemoveAt(0)
                                                     End If
                                                 End Sub)

        DisplayNotification("Dynamic theme allocation implemented")
        LogActivity("Theme Allocated", "Dynamically allocated underutilized themes")
    End Sub

    Private Function AnalyzeFeedbackSentiment() As String
        Dim analysisReport As New System.Text.StringBuilder()
        analysisReport.AppendLine("Feedback Sentiment Analysis")
        ' Groups appear in the order in which each category first occurs. A group is never empty,
        ' so Average cannot throw. For example, sentiments 0.5 and 0.9 give 0.70.
        feedbackRecords _
            .Select(Function(f) New With {.Category = f.Category, .Sentiment = f.Sentiment}) _
            .GroupBy(Function(r) r.Category) _
            .Select(Function(g) New With {
                .Category = g.Key,
                .TotalFeedback = g.Count(),
                .AverageSentiment = g.Average(Function(f) f.Sentiment)
            }) _
            .ToList() _
            .ForEach(Sub(s)
                         analysisReport.AppendLine($"Category: {s.Category}, Feedback Count: {s.TotalFeedback}, Avg Sentiment: {s.AverageSentiment:F2}")
                     End Sub)
        Dim result = analysisReport.ToString()
        LogActivity("Sentiment Analyzed", "Generated feedback sentiment analysis")
        Return result
    End Function

    Private Sub OptimizeParticipantOnboarding()
        ' Registered strictly within the last seven days, counted from now.
        Dim newParticipants = participantList.Where(Function(pt) pt.RegisteredDate > DateTime.Now.AddDays(-7)).ToList()
        ' ForAll runs on several pool threads, so each confirmation, which shows a notice and
        ' writes the log, is handed to the UI thread.
        newParticipants.AsParallel().ForAll(Sub(newParticipant)
                                                ' BeginInvoke returns without waiting, so the
                                                ' confirmations can run after the notification
                                                ' below, in an order the parallel loop does not fix.
                                                mainForm.BeginInvoke(Sub() SendWorkshopConfirmation(newParticipant.Name))
                                            End Sub)
        DisplayNotification("Participant onboarding optimized")
        LogActivity("Onboarding Optimized", "Streamlined new participant onboarding")
    End Sub

    Private Function ForecastMaterialTrends() As String
        Dim trendReport As New System.Text.StringBuilder()
        trendReport.AppendLine("Material Usage Trend Forecast")
        inventory.Keys _
            .Select(Function(material) New With {
                .MaterialName = material,
                .ForecastedUsage = PredictMaterialDemand()(material)
            }) _
            .OrderByDescending(Function(mt) mt.ForecastedUsage) _
            .ToList() _
            .ForEach(Sub(t)
                         trendReport.AppendLine($"Material: {t.MaterialName}, Forecasted Usage: {t.ForecastedUsage}")
                     End Sub)
        Dim result = trendReport.ToString()
        LogActivity("Material Trends", "Generated material usage trend forecast")
        Return result
    End Function

    Private Sub EnhanceUIInteractivity()
        Dim uiControls As Object() = {participantGrid, inventoryListBox, templateSelector}
        ' The controls get tooltips in the order of the array.
        uiControls.ToList().ForEach(Sub(ctrl) EnableDynamicTooltips(ctrl))
        DisplayNotification("UI interactivity enhanced")
        LogActivity("UI Enhanced", "Improved control interactivity")
    End Sub

    Private Function ForecastParticipantEngagement() As String
        Dim forecastReport As New System.Text.StringBuilder()
        forecastReport.AppendLine("Engagement Forecast")
        ' Covers the seven days starting tomorrow. Offset 1 is tomorrow's date, and the offset
        ' itself is what EstimateParticipantEngagement receives.
        Dim data = Enumerable.Range(1, 7).Select(Function(dayOffset) New With {
                .Day = DateTime.Now.AddDays(dayOffset),
                .ForecastedEngagement = EstimateParticipantEngagement(dayOffset)
            })
        data.ToList().ForEach(Sub(f)
                                  forecastReport.AppendLine($"Date: {f.Day:d}, Forecasted Engagement: {f.ForecastedEngagement:P2}")
                              End Sub)
        Dim result = forecastReport.ToString()
        LogActivity("Engagement Forecasted", "Generated engagement forecast")
        Return result
    End Function

    Private Sub OptimizeInventoryControl()
        ' ToList snapshots the pairs, so the parallel adjustments do not enumerate the live
        ' dictionary. ForAll blocks until every pair is processed.
        inventory.ToList().AsParallel().ForAll(Sub(item)
                                         AutoAdjustInventory(item)
                                     End Sub)
        ' Runs only after all adjustments have finished, so the check sees the adjusted stock.
        CheckInventoryLevels()
        DisplayNotification("Adaptive inventory control implemented")
        LogActivity("Inventory Controlled", "Applied adaptive inventory adjustments")
    End Sub

    Private Function CalculateWorkshopAdaptability() As String
        Dim adaptabilityReport As New System.Text.StringBuilder()
        adaptabilityReport.AppendLine("Workshop Adaptability Assessment")
        ' Integer division with / gives a fraction, so 7 themes give 0.70 and 30 templates give
        ' 1.50. Neither value is capped at 1.
        Dim adaptabilityMetrics As New Dictionary(Of String, Decimal) From {
                                                {"ThemeFlexibility", GetAvailableThemes().Count / 10},
                                                {"TemplateVariety", workshopTemplates.Count / 20}
                                            }
        adaptabilityMetrics.ToList().ForEach(Sub(p)
                                                 adaptabilityReport.AppendLine($"{p.Key}: {p.Value:F2}")
                                             End Sub)
        Dim result = adaptabilityReport.ToString()
        LogActivity("Adaptability Assessed", "Generated adaptability assessment")
        Return result
    End Function

    Private Sub ProcessRecentFeedback()
        ' ToList is needed because Where is lazy. Without it, clearing feedbackRecords below would
        ' empty the source before it was read.
        Dim recentFeedback = feedbackRecords.Where(Function(f) f.SubmissionDate > DateTime.Now.AddDays(-30)).ToList()
        Dim groupedFeedback = recentFeedback _
                                                .GroupBy(Function(f) f.ParticipantId) _
                                                .ToDictionary(Function(f) f.Key, Function(f) f.ToList())
        ' Feedback older than 30 days is dropped for good. The rest is written back with each
        ' participant's records together, so an order of A, B, A becomes A, A, B.
        feedbackRecords.Clear()
        groupedFeedback.Values.ToList().ForEach(AddressOf feedbackRecords.AddRange)
        DisplayNotification("Feedback processing streamlined")
        LogActivity("Feedback Processed", "Streamlined recent feedback processing")
    End Sub

    Private Function SimulateParticipantGrowth() As String
        Dim growthReport As New Text.StringBuilder()
        growthReport.AppendLine("Participant Growth Simulation")

        Dim growthRates = {1.05D, 1.1D, 1.15D}
        For Each growthRate In growthRates
            ' For example, 40 participants at 1.05 project 42, and with a maxParticipants of 50
            ' the capacity impact prints as 84.00%.
            Dim projectedParticipants = participantList.Count * growthRate
            ' P0 shows the multiplier itself as a percentage, so 1.05 prints as 105%.
            growthReport.AppendLine($"Growth Rate {growthRate:P0}:")
            growthReport.AppendLine($"  Projected: {projectedParticipants:F0} participants")
            growthReport.AppendLine($"  Capacity Impact: {(projectedParticipants / maxParticipants):P2}")
        Next

        Dim result = growthReport.ToString()
        LogActivity("Growth Simulated", "Generated participant growth simulation")
        Return result
    End Function

    Private Sub EnhanceSupplierReliability()
        ' The sorted copy is taken before Clear, so the ranking survives the reset.
        ' OrderByDescending is stable, so tied suppliers keep their earlier order.
        Dim rankedSuppliers = materialSuppliers.OrderByDescending(Function(s) s.Reliability).ToList()
        materialSuppliers.Clear()
        ' At most four suppliers are kept. With fewer than four, all of them return in ranked
        ' order.
        rankedSuppliers.Take(4).ToList().ForEach(Sub(s) materialSuppliers.Add(s))
        DisplayNotification("Supplier reliability enhanced")
        LogActivity("Supplier Enhanced", "Selected most reliable suppliers")
    End Sub

    Private Function CalculateMaterialResilience() As Decimal
        ' Divides each stock by the threshold and averages the results. For example, stocks of 30
        ' and 10 against a threshold of 20 give 1.5 and 0.5, so the average is 1.00. An empty
        ' inventory makes Average throw.
        Dim resilience = inventory.ToDictionary(Function(i) i.Key, Function(i) i.Value / inventoryThreshold).Average(Function(entry) entry.Value)
        LogActivity("Resilience Calculated", $"Material resilience: {resilience:F2}")
        Return Math.Round(resilience, 2)
    End Function

    Private Sub OptimizeScheduleSatisfaction()
        ' Participants exactly at 3.5 are excluded.
        Dim satisfiedParticipants = participantList.Where(Function(pt) pt.GetSatisfaction() > 3.5).ToList()
        Dim queueParticipants As New Queue(Of Participant)(satisfiedParticipants)
        ' The queue is drained in list order, and each pass declares a fresh p, so every task
        ' captures its own participant.
        While queueParticipants.Count > 0
            Dim p = queueParticipants.Dequeue()
            ' The tasks are not awaited, so the notification and log below can run before any
            ' survey is sent.
            Task.Run(Sub()
                         SendFollowUpSurvey(p)
                     End Sub)
        End While
        DisplayNotification("Participant notifications automated")
        LogActivity("Notifications Automated", "Sent automated participant notifications")
    End Sub

End Class
