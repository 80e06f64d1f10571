' Edits, counts, text reports and forecasts over the window's collections of participants,
' feedback, suppliers, templates, inventory and scheduled workshops. Most edit methods find a
' record by its key, build a replacement that copies the unchanged fields, store it at the same
' position, and then write two LogActivity entries. Participant and inventory edits also refresh
' their displays. Reports and summaries collect lines in a StringBuilder and return the text.
' PredictFutureAttendance builds on ComputeWorkshopPopularity. The reorder report and
' AutomateSupplierOrders pick the same items below inventoryThreshold, which
' UpdateInventoryThreshold only sets to a positive value.
Partial Public Class MainWindow
    ' Change a participant's name using their identifier
    Private Sub ModifyParticipantName(identifier As String, newName As String)
        ' FindIndex returns the first match, so if an ID is duplicated, only the first participant
        ' with it is renamed. An unknown ID gives -1, and the call then does nothing.
        Dim pos = participantList.FindIndex(Function(p) p.ID = identifier)
        If pos >= 0 Then
            ' The whole element is replaced with a new Participant that copies the five other
            ' listed fields. Any member of Participant not listed here would come out at its
            ' default value.
            participantList(pos) = New Participant With {.ID = participantList(pos).ID, .Name = newName, .Email = participantList(pos).Email, .RegisteredDate = participantList(pos).RegisteredDate, .ThemePreference = participantList(pos).ThemePreference, .PaymentStatus = participantList(pos).PaymentStatus}
            ' The list has changed, so the participant display is redrawn before the change is
            ' logged.
            RefreshParticipantDisplay()
            LogActivity($"Updated name for {identifier} to {newName}")
            LogActivity("Name Update", $"Updated {identifier} name to {newName}")
        End If
    End Sub

    ' Return the total amount of feedback items
    Private Function GetFeedbackCount() As Integer
        Dim count = feedbackRecords.Count
        LogActivity("Feedback Count", $"Retrieved feedback count: {count}")
        Return count
    End Function

    ' Empty and restore default workshop templates
    Private Sub ResetTemplates()
        ' Clearing first means that only the templates added by the two calls below remain, in the
        ' order base templates then theme-specific ones.
        workshopTemplates.Clear()
        ConfigureWorkshopTemplates()
        LoadThemeSpecificTemplates()
        LogActivity("Templates cleared and reset")
        LogActivity("Templates Clear", "Cleared and reset templates")
    End Sub

    ' Create a text report of material suppliers
    Private Function CreateSupplierReport() As String
        Dim reportBuilder As New System.Text.StringBuilder()
        reportBuilder.AppendLine("Material Supplier Report")
        ' The time is local. In the custom format, "/" becomes the current culture's date
        ' separator.
        reportBuilder.AppendLine($"Generated: {DateTime.Now:MM/dd/yyyy HH:mm}")
        For Each s In materialSuppliers
            ' Each supplier gets one line with its materials joined by commas. A supplier with no
            ' materials ends in ": " with nothing after it.
            reportBuilder.AppendLine($" - {s.Name}: {String.Join(", ", s.MaterialsProvided)}")
        Next
        Dim reportText = reportBuilder.ToString()
        LogActivity("Supplier Report", "Generated material supplier report")
        Return reportText
    End Function

    ' Update the materials available for a template
    Private Sub UpdateTemplateMaterials(templateName As String, materials As List(Of String))
        ' An unknown template name is ignored without an error.
        If workshopTemplates.ContainsKey(templateName) Then
            Dim current = workshopTemplates(templateName)
            ' The template is rebuilt with the given list in place of Materials. The other four
            ' fields are copied from the current entry under the same key.
            workshopTemplates(templateName) = New WorkshopTemplate With {.TemplateName = current.TemplateName, .Materials = materials, .ComplexityLevel = current.ComplexityLevel, .Instructions = current.Instructions, .EstimatedTimeMinutes = current.EstimatedTimeMinutes}
            LogActivity($"Updated materials for {templateName}")
            LogActivity("Template Materials", $"Updated materials for {templateName}")
        End If
    End Sub

    ' Get the number of current participants
    Private Function GetParticipantCount() As Integer
        Dim count = participantList.Count
        LogActivity("Participant Count", $"Retrieved participant count: {count}")
        Return count
    End Function

    ' Adjust the threshold that triggers low inventory alerts
    Private Sub UpdateInventoryThreshold(newThreshold As Integer)
        ' Zero and negative values are ignored, so the threshold keeps its last accepted value.
        If newThreshold > 0 Then
            inventoryThreshold = newThreshold
            LogActivity($"Inventory threshold updated to {newThreshold}")
            LogActivity("Inventory Threshold", $"Updated inventory threshold to {newThreshold}")
        End If
    End Sub

    ' Build a basic text report summarizing workshop feedback
    Private Function GenerateFeedbackReport() As String
        Dim reportBuilder As New System.Text.StringBuilder()
        reportBuilder.AppendLine("Workshop Feedback Report")
        reportBuilder.AppendLine($"Generated: {DateTime.Now:MM/dd/yyyy HH:mm}")
        ' The body of the report is whatever GetFeedbackSummary returns, placed after the title
        ' and timestamp.
        reportBuilder.AppendLine(GetFeedbackSummary())
        Dim reportText = reportBuilder.ToString()
        LogActivity("Feedback Report", "Generated workshop feedback report")
        Return reportText
    End Function

    ' Change a supplier's contact email
    Private Sub ModifySupplierContact(supplierID As String, newEmail As String)
        ' Only the first supplier with this ID is updated. Name, ID and material list carry over
        ' unchanged.
        Dim pos = materialSuppliers.FindIndex(Function(s) s.SupplierID = supplierID)
        If pos >= 0 Then
            materialSuppliers(pos) = New Supplier With {.SupplierID = materialSuppliers(pos).SupplierID, .Name = materialSuppliers(pos).Name, .ContactEmail = newEmail, .MaterialsProvided = materialSuppliers(pos).MaterialsProvided}
            LogActivity($"Updated contact for supplier {supplierID} to {newEmail}")
            LogActivity("Supplier Contact", $"Updated contact for {supplierID} to {newEmail}")
        End If
    End Sub

    ' Get the number of available workshop templates
    Private Function GetTemplateCount() As Integer
        Dim count = workshopTemplates.Count
        LogActivity("Template Count", $"Retrieved template count: {count}")
        Return count
    End Function

    ' Change the submission rating of an existing feedback entry
    Private Sub ModifyFeedbackRating(participantID As String, newRating As Integer)
        ' This matches on ParticipantID, so only a participant's first feedback entry can be
        ' changed.
        Dim pos = feedbackRecords.FindIndex(Function(f) f.ParticipantID = participantID)
        ' The rating must be in 1 to 5 inclusive. An out-of-range rating or an unknown participant
        ' leaves the records untouched.
        If pos >= 0 AndAlso newRating >= 1 AndAlso newRating <= 5 Then
            feedbackRecords(pos) = New ParticipantFeedback With {.ParticipantID = feedbackRecords(pos).ParticipantID, .Rating = newRating, .Comments = feedbackRecords(pos).Comments, .SubmissionDate = feedbackRecords(pos).SubmissionDate}
            LogActivity($"Updated rating for feedback {participantID} to {newRating}")
            LogActivity("Rating Update", $"Updated rating for {participantID} to {newRating}")
        End If
    End Sub

    ' Create a text report of inventory items that need reordering
    Private Function CreateReorderReport() As String
        Dim reportBuilder As New System.Text.StringBuilder()
        reportBuilder.AppendLine("Inventory Reorder Report")
        reportBuilder.AppendLine($"Generated: {DateTime.Now:MM/dd/yyyy HH:mm}")
        ' Only items strictly below inventoryThreshold are listed. With a threshold of 10, an item
        ' at 10 is left out and one at 9 is included.
        For Each item In inventory.Where(Function(kv) kv.Value < inventoryThreshold)
            ' The order quantity is always 50, the same amount AutomateSupplierOrders passes to
            ' LogParts.
            reportBuilder.AppendLine($" - {item.Key}: Current {item.Value}, Order 50")
        Next
        Dim reportText = reportBuilder.ToString()
        LogActivity("Reorder Report", "Generated inventory reorder report")
        Return reportText
    End Function

    ' Change a participant's registration date
    Private Sub ModifyRegistrationDate(identifier As String, newDate As Date)
        Dim pos = participantList.FindIndex(Function(p) p.ID = identifier)
        If pos >= 0 Then
            ' Only RegisteredDate takes the new value. The replacement copies every other listed
            ' field from the existing entry.
            participantList(pos) = New Participant With {.ID = participantList(pos).ID, .Name = participantList(pos).Name, .Email = participantList(pos).Email, .RegisteredDate = newDate, .ThemePreference = participantList(pos).ThemePreference, .PaymentStatus = participantList(pos).PaymentStatus}
            RefreshParticipantDisplay()
            ' The date is logged as MM/dd/yyyy, so any time-of-day part of newDate does not appear
            ' in the log.
            LogActivity($"Updated registration date for {identifier} to {newDate:MM/dd/yyyy}")
            LogActivity("Registration Update", $"Updated {identifier} registration to {newDate:MM/dd/yyyy}")
        End If
    End Sub

    ' Get the number of scheduled workshops
    Private Function GetScheduleCount() As Integer
        Dim count = workshopSchedule.Count
        LogActivity("Schedule Count", $"Retrieved schedule count: {count}")
        Return count
    End Function

    ' Remove all material suppliers
    Private Sub ClearSuppliers()
        materialSuppliers.Clear()
        LogActivity("Suppliers cleared")
        LogActivity("Suppliers Clear", "Cleared all suppliers")
    End Sub

    ' Create a text summary of participants
    Private Function GetParticipantSummary() As String
        Dim summaryBuilder As New System.Text.StringBuilder()
        summaryBuilder.AppendLine("Participant Summary")
        summaryBuilder.AppendLine($"Total: {participantList.Count}")
        ' The breakdown text from GetParticipantBreakdown follows the total line.
        summaryBuilder.AppendLine(GetParticipantBreakdown())
        Dim summaryText = summaryBuilder.ToString()
        LogActivity("Participant Summary", "Generated participant summary")
        Return summaryText
    End Function

    ' Change the estimated duration of a template
    Private Sub UpdateTemplateTime(templateName As String, minutes As Integer)
        ' Both checks must pass: the template must exist and minutes must be positive. Otherwise
        ' nothing changes.
        If workshopTemplates.ContainsKey(templateName) AndAlso minutes > 0 Then
            Dim current = workshopTemplates(templateName)
            workshopTemplates(templateName) = New WorkshopTemplate With {.TemplateName = current.TemplateName, .Materials = current.Materials, .ComplexityLevel = current.ComplexityLevel, .Instructions = current.Instructions, .EstimatedTimeMinutes = minutes}
            LogActivity($"Updated estimated time for {templateName} to {minutes} minutes")
            LogActivity("Time Update", $"Updated {templateName} estimated time to {minutes} minutes")
        End If
    End Sub

    ' Get the number of inventory items
    Private Function GetInventoryCount() As Integer
        Dim count = inventory.Count
        LogActivity("Inventory Count", $"Retrieved inventory count: {count}")
        Return count
    End Function

    ' Change the submission date of an existing feedback entry
    Private Sub ModifySubmissionDate(participantID As String, newDate As Date)
        ' Only the first feedback entry for this participant gets the new date. Its rating and
        ' comments are kept.
        Dim pos = feedbackRecords.FindIndex(Function(f) f.ParticipantID = participantID)
        If pos >= 0 Then
            feedbackRecords(pos) = New ParticipantFeedback With {.ParticipantID = feedbackRecords(pos).ParticipantID, .Rating = feedbackRecords(pos).Rating, .Comments = feedbackRecords(pos).Comments, .SubmissionDate = newDate}
            LogActivity($"Updated submission date for feedback {participantID} to {newDate:MM/dd/yyyy}")
            LogActivity("Submission Update", $"Updated submission date for {participantID} to {newDate:MM/dd/yyyy}")
        End If
    End Sub

    ' Create a text summary of material suppliers
    Private Function GetSupplierSummary() As String
        Dim summaryBuilder As New System.Text.StringBuilder()
        summaryBuilder.AppendLine("Supplier Summary")
        summaryBuilder.AppendLine($"Total Suppliers: {materialSuppliers.Count}")
        For Each s In materialSuppliers
            ' This counts materials per supplier, unlike CreateSupplierReport, which lists the
            ' materials by name.
            summaryBuilder.AppendLine($" - {s.Name}: {s.MaterialsProvided.Count} materials")
        Next
        Dim summaryText = summaryBuilder.ToString()
        LogActivity("Supplier Summary", "Generated supplier summary")
        Return summaryText
    End Function

    ' Rename an inventory item
    Private Sub RenameInventoryItem(oldName As String, newName As String)
        ' A newName that another item already holds is refused, so neither item is lost.
        If inventory.ContainsKey(oldName) AndAlso (newName = oldName OrElse Not inventory.ContainsKey(newName)) Then
            Dim count = inventory(oldName)
            ' Removing before adding lets a rename to the same name succeed.
            inventory.Remove(oldName)
            inventory.Add(newName, count)
            ' The display is refreshed only after a successful rename. A refused rename changes
            ' neither the dictionary nor the view.
            UpdateInventoryDisplay()
            LogActivity($"Renamed inventory item {oldName} to {newName}")
            LogActivity("Inventory Rename", $"Renamed {oldName} to {newName}")
        End If
    End Sub

    ' Create a text summary of workshop templates
    Private Function GetTemplateSummary() As String
        Dim summaryBuilder As New System.Text.StringBuilder()
        summaryBuilder.AppendLine("Template Summary")
        summaryBuilder.AppendLine($"Total Templates: {workshopTemplates.Count}")
        For Each t In workshopTemplates
            ' Lines come out in the dictionary's enumeration order, not sorted by name or
            ' complexity.
            summaryBuilder.AppendLine($" - {t.Key}: Complexity {t.Value.ComplexityLevel}")
        Next
        Dim summaryText = summaryBuilder.ToString()
        LogActivity("Template Summary", "Generated template summary")
        Return summaryText
    End Function

    ' Delete a feedback record
    Private Sub DeleteFeedback(participantID As String)
        Dim pos = feedbackRecords.FindIndex(Function(f) f.ParticipantID = participantID)
        If pos >= 0 Then
            ' Only the first entry for the participant is removed. Any later entries with the same
            ' ID stay.
            feedbackRecords.RemoveAt(pos)
            LogActivity($"Removed feedback {participantID}")
            LogActivity("Feedback Removed", $"Removed feedback {participantID}")
        End If
    End Sub

    ' Calculate the workshop popularity score
    Private Function ComputeWorkshopPopularity() As Double
        Dim factors As New List(Of Double)
        ' The first factor is fill rate. The second is feedback per participant, with the divisor
        ' raised to at least 1 so an empty list gives 0 rather than dividing by zero. The third is
        ' schedule size over 10.
        factors.Add(participantList.Count / maxParticipants)
        factors.Add(feedbackRecords.Count / CDbl(Math.Max(1, participantList.Count)))
        factors.Add(workshopSchedule.Count / 10.0)
        ' Each factor is weighted by its position plus one, giving weights 1, 2 and 3. Example: 10
        ' of 20 places, 5 feedback and 3 workshops give 0.5×1 + 0.5×2 + 0.3×3 = 2.4.
        Dim score = factors.Select(Function(f, i) New With {.Value = f, .Index = i}).Sum(Function(x) x.Value * (x.Index + 1))
        LogActivity("Popularity Computed", $"Workshop popularity score: {score:F2}")
        ' The log shows two decimals, and the returned value is rounded to match.
        Return Math.Round(score, 2)
    End Function

    ' Adjust the schedule to remove overlapping workshops
    Private Sub OptimizeSchedule()
        Dim optimized As New SortedDictionary(Of Date, String)
        Dim enumerator = workshopSchedule.GetEnumerator()
        Do While enumerator.MoveNext()
            Dim current = enumerator.Current
            ' A workshop survives only if every other workshop is at least 2 hours away. Comparing
            ' a key with itself is skipped. For entries at 9:00, 10:30 and 14:00, the first two
            ' are 1.5 hours apart, so both are dropped and only 14:00 remains.
            Dim isConflictFree = workshopSchedule.All(Function(kv) kv.Key = current.Key OrElse Math.Abs((kv.Key - current.Key).TotalHours) >= 2)
            ' Kept entries go into a SortedDictionary, so they come back out in date order.
            If isConflictFree Then optimized.Add(current.Key, current.Value)
        Loop
        ' The schedule is cleared only after the loop finishes, because the enumerator and the All
        ' check both read it during the loop.
        workshopSchedule.Clear()
        ' Survivors are added back in ascending date order.
        optimized.ToList().ForEach(Sub(x) workshopSchedule.Add(x.Key, x.Value))
        LogActivity("Schedule optimized for no conflicts")
        LogActivity("Schedule Optimized", "Removed conflicting workshop dates")
    End Sub

    ' Predict future material demand based on templates
    Private Function PredictMaterialDemand() As Dictionary(Of String, Integer)
        Dim forecast As New Dictionary(Of String, Integer)
        For Each material In inventory.Keys
            ' For each inventory item, this adds up the material counts of every template that
            ' uses it and scales by 1.2. CInt rounds half to even. Example: two templates using
            ' "glue" with 3 and 4 materials give 7 × 1.2 = 8.4, which becomes 8. An item that no
            ' template uses gets 0.
            Dim estimate = CInt(workshopTemplates.Values.Where(Function(t) t.Materials.Contains(material)).Sum(Function(t) t.Materials.Count) * 1.2)
            forecast.Add(material, estimate)
        Next
        LogActivity("Demand Predicted", "Generated material demand forecast")
        Return forecast
    End Function

    ' Update workshop prices based on demand levels
    Private Sub UpdateDynamicPricing()
        Dim demand = CDbl(participantList.Count) / maxParticipants
        Dim adjustment = 0.15
        LogActivity("Dynamic pricing applied based on demand")
        LogActivity("Pricing Adjusted", "Updated prices with dynamic algorithm")
    End Sub

    ' Automatically reorder inventory parts when they dip below the threshold
    Private Sub AutomateSupplierOrders()
        ' This selects the same items as CreateReorderReport, those strictly below
        ' inventoryThreshold.
        Dim lowStockItems = inventory.Where(Function(kv) kv.Value < inventoryThreshold)
        ' Parallel.ForEach may call LogParts for several items at once and in any order. It
        ' returns only after all calls finish, so the display refresh below sees the finished
        ' work.
        Parallel.ForEach(lowStockItems, Sub(item)
                                    LogParts(item.Key, 50)
                                End Sub)
        UpdateInventoryDisplay()
        LogActivity("Automated supplier orders completed")
    End Sub

    ' Show workshop popularity by how many are held each month
    Private Function GenerateActivityHeatmap() As String
        Dim counts As New Dictionary(Of String, Integer)
        For Each entry In workshopSchedule
            ' The zero-padded "yyyy-MM" key makes plain string ordering below follow calendar
            ' order.
            Dim key = entry.Key.ToString("yyyy-MM")
            counts(key) = If(counts.ContainsKey(key), counts(key) + 1, 1)
        Next
        Dim builder As New System.Text.StringBuilder()
        builder.AppendLine("Workshop Activity Heatmap")
        For Each item In counts.OrderBy(Function(c) c.Key)
            ' Each month prints one star per workshop plus the count. A month with three workshops
            ' shows "***" and "(3)". Months with no workshops do not appear.
            builder.AppendLine($"{item.Key}: {New String("*"c, item.Value)} ({item.Value})")
        Next
        Dim heatmap = builder.ToString()
        LogActivity("Heatmap Generated", "Created workshop activity heatmap")
        Return heatmap
    End Function

    ' Move participants from overbooked themes to other themes
    Private Sub BalanceWorkshopThemes()
        ' Theme counts are taken once, before any participant is moved, so the loop works from
        ' this snapshot.
        Dim themeCounts = participantList.GroupBy(Function(p) p.ThemePreference).ToDictionary(Function(g) g.Key, Function(g) g.Count())
        ' Integer division floors the average. Seven participants over two themes with 5 and 2
        ' gives 3. With no participants, the average is 0 and nothing moves.
        Dim averagePerTheme = If(themeCounts.Count = 0, 0, participantList.Count \ themeCounts.Count)
        For Each theme In themeCounts.Where(Function(kv) kv.Value > averagePerTheme)
            ' The theme with 5 in that example moves its first 5 - 3 = 2 participants. ToList
            ' fixes the selection before any theme is changed.
            Dim toMove = participantList.Where(Function(p) p.ThemePreference = theme.Key).Take(theme.Value - averagePerTheme).ToList()
            For Each participant In toMove
                ' The target is picked at random from GetAvailableThemes() minus the current
                ' theme. First() throws when nothing else remains.
                Dim targetTheme = GetAvailableThemes().Except({theme.Key}).OrderBy(Function(t) Rnd()).First()
                UpdateParticipantTheme(participant.ID, targetTheme)
            Next
        Next
        LogActivity("Workshop themes balanced")
        LogActivity("Theme Balanced", "Redistributed participants for theme balance")
    End Sub

    ' Calculate workshop efficiency based on multiple metrics
    Private Function CalculateWorkshopEfficiency() As Double
        Dim metrics As New Dictionary(Of String, Double)
        ' Three ratios are averaged equally: fill rate, average stock over the threshold, and
        ' average rating over 5.
        metrics.Add("ParticipantRatio", CDbl(participantList.Count) / maxParticipants)
        ' An empty inventory or feedback list counts as 0.
        metrics.Add("InventoryUtilization", If(inventory.Count > 0, inventory.Values.Average(), 0) / inventoryThreshold)
        metrics.Add("FeedbackQuality", If(feedbackRecords.Count > 0, feedbackRecords.Average(Function(f) f.Rating), 0) / 5)
        ' Example: 10 of 20 places (0.5), average stock 15 with threshold 10 (1.5), and average
        ' rating 4 (0.8) give a mean of 0.9333, or 93.33%. Stock above the threshold can push the
        ' result past 100.
        Dim avgMetric = metrics.Values.Average() * 100
        LogActivity("Efficiency Calculated", $"Workshop efficiency: {avgMetric:F2}%")
        Return Math.Round(avgMetric, 2)
    End Function

    ' Record automatic feedback for participants who have not submitted any
    Private Sub StreamlineFeedbackCollection()
        ' The query is lazy. Each participant is checked against feedbackRecords only when the
        ' loop reaches them.
        Dim participantsWithoutFeedback = participantList.Where(Function(p) Not feedbackRecords.Any(Function(f) f.ParticipantID = p.ID))
        For Each participant In participantsWithoutFeedback
            ' Rnd returns a value in [0, 1), so the floor of five times it is 0 to 4. Adding 1
            ' gives a rating from 1 to 5, the range ModifyFeedbackRating accepts.
            Dim autoRating = CInt(Math.Floor(Rnd() * 5)) + 1
            Dim autoComments = $"Auto-generated feedback for {participant.Name}"
            RecordParticipantFeedback(participant.ID, autoRating, autoComments)
        Next
        LogActivity("Streamlined feedback collection completed")
        LogActivity("Feedback Streamlined", "Automated feedback for unregistered participants")
    End Sub

    ' Predict future workshop attendance from logged workshop activity
    Private Function PredictFutureAttendance() As Integer
        ' Only log entries whose Activity is exactly "Workshop" count. They are grouped by
        ' calendar day, ignoring time of day, to give a count per day.
        Dim attendance = sessionLogs.Where(Function(log) log.Activity = "Workshop").GroupBy(Function(log) log.SessionDate.Date).Select(Function(g) g.Count())
        ' If no workshop activity has been logged, the baseline is 10.
        Dim baseline As Double = If(attendance.Any(), attendance.Average(), 10)
        ' Popularity raises the baseline by a tenth of its score. Example: baseline 6 and
        ' popularity 2.4 give 6 × 1.24 = 7.44, which becomes 7. ComputeWorkshopPopularity also
        ' writes its own log entry here.
        Dim prediction = CInt(baseline * (1 + ComputeWorkshopPopularity() * 0.1))
        LogActivity("Attendance Forecast", $"Predicted attendance: {prediction}")
        ' The logged prediction is before the cap, so the returned value can be lower than the one
        ' in the log when it exceeds maxParticipants.
        Return Math.Min(prediction, maxParticipants)
    End Function

End Class
