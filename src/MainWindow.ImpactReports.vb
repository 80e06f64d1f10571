Imports System.Text

Partial Public Class MainWindow

    ''' <summary>
    ''' Builds the report by projecting each inventory entry to a score of its quantity times 0.08.
    ''' It writes one F2 line per material after the title, then logs the run before returning the
    ''' text. An empty inventory yields the title alone.
    ''' </summary>
    Private Function GenerateEcoImpactAnalysis() As String
        Dim report As New StringBuilder
        report.AppendLine("Eco-Impact Analysis")
        ' The projection is lazy and runs while the loop below reads it. Example: 25 units gives
        ' 25 × 0.08 = 2, printed as "2.00 eco-impact".
        Dim ecoProfiles = inventory.
            Select(Function(kvp) New With {
                .Material = kvp.Key,
                .EcoScore = kvp.Value * 0.08
            })

        For Each eco In ecoProfiles
            report.AppendLine($"{eco.Material}: {eco.EcoScore:F2} eco-impact")
        Next

        Dim finalReport = report.ToString
        LogActivity("Eco-Impact Analyzed", "Analyzed eco-impact")
        Return finalReport
    End Function

    ''' <summary>
    ''' Binds the participant grid to a fresh list of display rows sorted by name, then notifies and
    ''' logs. The grid's columns come from the anonymous type's members.
    ''' </summary>
    Private Sub ShowParticipantsByName()
        ' ToList materialises the rows, because a WinForms DataSource needs a list rather than a
        ' lazy query. The Category column carries ThemePreference. Creation count and registration
        ' date are turned into strings, so those columns hold text.
        participantGrid.DataSource = participantList.
            Select(Function(p) New With {
                .Name = p.Name,
                .Category = p.ThemePreference,
                .Creations = p.CreationCount.ToString,
                .Join = p.RegisteredDate.ToShortDateString
            }).
            OrderBy(Function(p) p.Name).
            ToList
        DisplayNotification("Participant presentation enhanced")
        LogActivity("Presentation Enhanced", "Enhanced participant presentation")
    End Sub

    Private Function GenerateSupplierConsistencyProjection() As String

        Dim report As New StringBuilder
        report.AppendLine("Supplier Consistency Projection")
        ' Holding the query As Object makes the loop below enumerate it and read Supplier and
        ' Consistency through late binding, resolved at run time rather than checked at compile
        ' time. Each supplier's Reliability is printed with F2.
        Dim consistencyProjection As Object = materialSuppliers.Select(Function(s) New With {.Supplier = s.Name, .Consistency = s.Reliability})

        For Each supplier In consistencyProjection
            report.AppendLine($"{supplier.Supplier}: {supplier.Consistency:F2} consistency points")
        Next

        Dim finalReport = report.ToString
        LogActivity("Consistency Projected", "Projected supplier consistency")
        Return finalReport
    End Function

    Private Sub MakeFeedbackEditable()
        ' Opens the feedback box for editing.
        feedbackTextBox.ReadOnly = False
        ' ShowLowestRatedFeedback also sets this box's BackColor, so whichever of the two runs
        ' later decides the colour.
        feedbackTextBox.BackColor = Color.FromArgb(255, 245, 230)
        DisplayNotification("Feedback responsiveness amplified")
        LogActivity("Feedback Amplified", "Amplified feedback responsiveness")
    End Sub

    ''' <summary>
    ''' Writes three headline figures: the participant count, the sum of every participant's
    ''' CreationCount, and CalculateEngagementIndex to two decimals. With no participants the first
    ''' two print 0.
    ''' </summary>
    Private Function GenerateWorkshopImpactSnapshot() As String

        Dim report As New StringBuilder
        report.AppendLine("Workshop Impact Snapshot")
        report.AppendLine($"Participants Engaged: {participantList.Count}")
        report.AppendLine($"Creations Completed: {participantList.Sum(Function(p) p.CreationCount)}")
        report.AppendLine($"Engagement Index: {CalculateEngagementIndex():F2}")
        Dim finalReport = report.ToString
        LogActivity("Impact Snapshot", "Generated impact snapshot")
        Return finalReport
    End Function

    ''' <summary>
    ''' Rebuilds the schedule so every existing date keeps its slot but is relabelled "Smart Slot:
    ''' yyyy-MM-dd". Earlier labels are discarded.
    ''' </summary>
    Private Sub RelabelScheduleAsSmartSlots()
        ' The keys are copied to a list first, because Clear below empties the collection the Keys
        ' view reads from. The copied dates are distinct, so AddSmartSlot cannot meet a duplicate
        ' here.
        Dim scheduleSlots = workshopSchedule.Keys.ToList()

        workshopSchedule.Clear()
        scheduleSlots.ForEach(Sub(slot) AddSmartSlot(slot))
        DisplayNotification("Schedule intelligence deployed")
        LogActivity("Schedule Deployed", "Deployed intelligent scheduling")
    End Sub

    ''' <summary>
    ''' Groups participants by ThemePreference and reports, per theme, its participant count and how
    ''' many feedback records belong to any of its members. Groups appear in the order their theme
    ''' first occurs in participantList.
    ''' </summary>
    Private Function GeneratePreferenceDiversityAnalysis() As String

        Dim report As New StringBuilder
        report.AppendLine("Preference Diversity Analysis")
        ' For each group this scans every feedback record and, for each record, the group's
        ' members. Example: a theme with two participants, one of whom has three feedback records,
        ' prints Participants: 2 and Feedback: 3. Because the query is held As Object, the loop
        ' reads its members through late binding.
        Dim preferenceGroups As Object = participantList.GroupBy(Function(p) p.ThemePreference).Select(Function(g) New With {.Theme = g.Key, .Count = g.Count(), .FeedbackEngagement = feedbackRecords.Where(Function(f) g.Any(Function(p) p.ID = f.ParticipantID)).Count})

        For Each group In preferenceGroups
            report.AppendLine($"{group.Theme}:")
            report.AppendLine($"  - Participants: {group.Count}")
            report.AppendLine($"  - Feedback: {group.FeedbackEngagement}")
        Next

        Dim finalReport = report.ToString
        LogActivity("Diversity Analyzed", "Analyzed preference diversity")
        Return finalReport
    End Function

    ''' <summary>
    ''' Raises each stocked material to at least the demand implied by the templates, then refreshes
    ''' the inventory display, notifies and logs.
    ''' </summary>
    Private Sub RaiseStockToTemplateDemand()

        ' Flattens every template's material list, groups identical names and maps each to
        ' CountGroupDemand, which is occurrences times participant count. Example: "Moss" in three
        ' templates with 10 participants gives 30, so RaiseStockLevel lifts a Moss stock of 12 to
        ' 30 and leaves 45 unchanged. Grouping makes the keys unique, so ToDictionary cannot meet
        ' a duplicate.
        Dim materialUsage = workshopTemplates.
            Values.
            SelectMany(Function(t) t.Materials).
            GroupBy(Function(m) m).
            ToDictionary(Function(k) k.Key, Function(v) CountGroupDemand(v))

        ' ForAll runs RaiseStockLevel on thread-pool threads in no fixed order. It blocks until every
        ' entry is done, so UpdateInventoryDisplay below sees the finished allocation.
        materialUsage.AsParallel.ForAll(Sub(kvp) RaiseStockLevel(kvp))

        UpdateInventoryDisplay()
        DisplayNotification("Stock allocation streamlined")
        LogActivity("Allocation Streamlined", "Streamlined stock allocation")
    End Sub

    ''' <summary>
    ''' Reports one F2 eco-score line per inventory entry, each computed by ProjectEcoScore. The
    ''' loop reads Material and EcoScore from whatever that returns, so its result must expose both
    ''' members. An empty inventory gives only the title.
    ''' </summary>
    Private Function GenerateEcoTrajectoryProjection() As String

        Dim report As New StringBuilder
        report.AppendLine("Eco-Trajectory Projection")

        Dim ecoProfile = inventory.
            Select(Function(kvp) ProjectEcoScore(kvp))

        For Each profile In ecoProfile
            report.AppendLine($"{profile.Material}: {profile.EcoScore:F2} eco-score")
        Next

        Dim finalReport = report.ToString
        LogActivity("Eco-Trajectory Projected", "Projected eco-trajectory")
        Return finalReport
    End Function

    ''' <summary>
    ''' Reports the supplier count and the total of their MaterialsProvided counts. A material
    ''' listed by several suppliers is counted once per supplier.
    ''' </summary>
    Private Function GenerateSupplierImpactReport() As String

        Dim report As New StringBuilder
        report.AppendLine("Supplier Impact Report")
        report.AppendLine($"Active Suppliers: {materialSuppliers.Count}")
        ' Sum over no suppliers is 0.
        report.AppendLine($"Material Contributions: {materialSuppliers.Sum(Function(s) s.MaterialsProvided.Count)}")
        Dim finalReport = report.ToString
        LogActivity("Impact Generated", "Generated supplier impact report")
        Return finalReport
    End Function

    ''' <summary>
    ''' Picks feedback that matches the filter below and passes each record to ReinforceParticipant,
    ''' which asks ModifyFeedbackRating for the record's rating plus 2, so a 3 becomes a request for
    ''' 5.
    ''' </summary>
    Private Sub ReinforceInteractiveFeedback()

        ' Like is case-sensitive under the default Option Compare Binary and matches "interactive"
        ' anywhere in the text. Count here is the LINQ character count of the string, so any
        ' comment longer than seven characters also qualifies; for example, "Great fun!" has ten.
        Dim interactiveFeedback = feedbackRecords.
            Where(Function(r) r.Comments Like "*interactive*" OrElse r.Comments.Count > 7).
            ToList

        ' The list above is complete before any rating is changed, so the set of records is fixed
        ' before ModifyFeedbackRating runs.
        interactiveFeedback.ForEach(Sub(record) ReinforceParticipant(record))

        DisplayNotification("Dynamic response processing deployed")
        LogActivity("Response Processed", "Deployed dynamic response processing")
    End Sub

    Private Function GenerateOperationalResilienceAnalysis() As String

        Dim report As New StringBuilder
        report.AppendLine("Operational Resilience Analysis")
        ' VB's / returns a Double even for two Integers, so these ratios keep their fractions: 12
        ' participants of 20 gives 0.60, and 3 suppliers gives 0.50. A zero maxParticipants gives
        ' Infinity or NaN rather than an exception. An empty inventory makes Average throw.
        Dim resilienceReport = New Dictionary(Of String, Double) From {
            {"ParticipantCapacity", participantList.Count / maxParticipants},
            {"StockBuffer", inventory.Values.Average / inventoryThreshold},
            {"SupplierDiversity", materialSuppliers.Count / 6}
        }

        For Each metric In resilienceReport
            report.AppendLine($"{metric.Key}: {metric.Value:F2}")
        Next

        Dim finalReport = report.ToString
        LogActivity("Resilience Analyzed", "Analyzed operational resilience")
        Return finalReport
    End Function

    Private Sub ListTemplatesByMaterialCount()

        ' Cleared first so repeated calls do not duplicate entries.
        templateSelector.Items.Clear()
        ' OrderBy sorts ascending and is stable, so templates with the fewest materials come first
        ' and ties keep the dictionary's enumeration order. ToList is needed because ForEach
        ' belongs to List.
        workshopTemplates.
            OrderBy(Function(kvp) kvp.Value.Materials.Count).
            ToList.
            ForEach(Sub(kvp)
                        templateSelector.Items.Add(kvp.Key)
                    End Sub)
        DisplayNotification("Template presentation refined")
        LogActivity("Presentation Refined", "Refined template presentation")
    End Sub

    ''' <summary>
    ''' Groups feedback by the calendar month of SubmissionDate and prints each month's average
    ''' rating plus 0.3. Only the month is used, so the same month from different years falls into
    ''' one group.
    ''' </summary>
    Private Function GenerateSatisfactionTrendsProjection() As String

        Dim report As New StringBuilder
        report.AppendLine("Satisfaction Trends Projection")

        ' Each group holds at least one record, so Average cannot throw here. Example: ratings of
        ' 4 and 5 average 4.5 and print "4.80/5".
        For Each trend In feedbackRecords.GroupBy(Function(f) f.SubmissionDate.Month).
                Select(Function(g) New With {
                    .Month = g.Key,
                    .ProjectedSatisfaction = g.Average(Function(f) f.Rating) + 0.3
                })
            report.AppendLine($"Month {trend.Month}: {trend.ProjectedSatisfaction:F2}/5")
        Next

        Dim finalReport = report.ToString
        LogActivity("Satisfaction Projected", "Projected satisfaction trends")
        Return finalReport
    End Function

    Private Sub StyleScheduleCalendar()
        scheduleCalendar.BackColor = Color.FromArgb(235, 245, 255)
        scheduleCalendar.ForeColor = Color.FromArgb(0, 90, 130)
        DisplayNotification("Schedule presentation augmented")
        LogActivity("Presentation Augmented", "Augmented schedule presentation")
    End Sub

    Private Function GenerateMaterialImpactReport() As String

        Dim report As New StringBuilder
        report.AppendLine("Material Impact Report")
        report.AppendLine($"Total Materials: {inventory.Count}")
        ' Average throws on an empty inventory. A mean stock of 30 against a threshold of 20
        ' prints 1.50.
        report.AppendLine($"Utilization Efficiency: {inventory.Values.Average / inventoryThreshold:F2}")
        Dim finalReport = report.ToString
        LogActivity("Impact Generated", "Generated material impact report")
        Return finalReport
    End Function

    ''' <summary>
    ''' Lifts every material below inventoryThreshold to exactly the threshold, then refreshes the
    ''' display. Example: with a threshold of 20, a stock of 12 becomes 20 while a stock of 25 is
    ''' untouched.
    ''' </summary>
    Private Sub RaiseLowStockToThreshold()
        ' ToDictionary finishes reading inventory before any write begins, so the writes below
        ' never run while inventory is being enumerated.
        Dim stockLevels = inventory.Where(Function(i) IsBelowThreshold(i)).ToDictionary(Function(i) i.Key, Function(i) inventoryThreshold)

        ' ApplyStockEntry takes Object, so Key and Value are read through late binding. ForAll
        ' returns only after every entry is written, so UpdateInventoryDisplay sees the raised
        ' levels.
        stockLevels.AsParallel().ForAll(Sub(kvp) ApplyStockEntry(kvp))
        UpdateInventoryDisplay()
        DisplayNotification("Smart stock management deployed")
        LogActivity("Stock Managed", "Deployed smart stock management")
    End Sub

    Private Function GenerateEngagementPatternsAnalysis() As String

        Dim report As New StringBuilder
        report.AppendLine("Engagement Patterns Analysis")
        ' New With {p.Name} infers a member called Name. Because the query is held As Object, the
        ' loop reads Name and PatternScore through late binding, and CalculateEngagementScore runs
        ' once per participant as the loop advances.
        Dim engagementPatterns As Object = participantList.Select(Function(p) New With {p.Name, .PatternScore = CalculateEngagementScore(p)})

        For Each pattern In engagementPatterns
            report.AppendLine($"{pattern.Name}: {pattern.PatternScore:F2} pattern score")
        Next

        Dim finalReport = report.ToString
        LogActivity("Patterns Analyzed", "Analyzed engagement patterns")
        Return finalReport
    End Function

    ''' <summary>
    ''' Replaces the form's supplier list with a fresh ListBox that shows each supplier and its
    ''' supply count, fewest supplies first.
    ''' </summary>
    Private Sub ShowSupplierList()

        Dim suppliersList As New ListBox With {.Name = "suppliersList", .Location = New Point(400, 220), .Size = New Size(380, 120)}
        materialSuppliers.OrderBy(Function(s) s.MaterialsProvided.Count).ToList.ForEach(Sub(supplier)
                                                                                suppliersList.Items.Add($"{supplier.Name}: {supplier.MaterialsProvided.Count} supplies")
                                                                            End Sub)
        ' Looking up a control by a name that is not present returns Nothing, so on the first call
        ' the ?. skips Dispose. On later calls Dispose removes the old list from the form, so
        ' repeated calls leave one list rather than stacking copies.
        mainForm.Controls("suppliersList")?.Dispose()
        mainForm.Controls.Add(suppliersList)
        DisplayNotification("Supplier presentation refined")
        LogActivity("Presentation Refined", "Refined supplier presentation")
    End Sub

    ''' <summary>
    ''' Projects the engagement index over the next four weeks, growing it by one twelfth per week.
    ''' </summary>
    Private Function GenerateImpactTrajectoryProjection() As String

        Dim report As New StringBuilder
        report.AppendLine("Impact Trajectory Projection")

        ' w runs from 1 to 4, and the dates are now plus 7, 14, 21 and 28 days, printed as
        ' yyyy-MM, so neighbouring rows can share a month. w / 12 is a Double, so with an index of
        ' 2, week 3 gives 2 × 1.25 = 2.50. CalculateEngagementIndex is called again for each row
        ' as the loop reads it.
        For Each future In Enumerable.Range(1, 4).
            Select(Function(w) New With {
                .Month = Date.Now.AddDays(w * 7),
                .ProjectedImpact = CalculateEngagementIndex() * (1 + w / 12)
            })
            report.AppendLine($"{future.Month:yyyy-MM}: {future.ProjectedImpact:F2} impact score")
        Next

        Dim finalReport = report.ToString
        LogActivity("Impact Projected", "Projected impact trajectory")
        Return finalReport
    End Function

    ''' <summary>
    ''' Fills the feedback box with up to seven of the lowest-rated comments, each prefixed by its
    ''' short submission date, in a monospaced font.
    ''' </summary>
    Private Sub ShowLowestRatedFeedback()
        feedbackTextBox.BackColor = Color.FromArgb(245, 235, 215)
        feedbackTextBox.Font = New Font("Courier New", 10)

        ' Aggregate without a seed throws on an empty sequence. DefaultIfEmpty("") supplies one
        ' empty element, so no feedback leaves the box empty. Ties in Rating keep feedbackRecords
        ' order because OrderBy is stable.
        feedbackTextBox.Text = feedbackRecords.
            OrderBy(Function(f) f.Rating).
            Select(Function(f) $"[{f.SubmissionDate.ToShortDateString}] {f.Comments}").
            Take(7).DefaultIfEmpty("").
            Aggregate(Function(s1, s2) s1 & vbCrLf & s2)
        DisplayNotification("Feedback presentation augmented")
        LogActivity("Presentation Augmented", "Augmented feedback presentation")
    End Sub

    ''' <summary>
    ''' Returns the title line alone and logs the call.
    ''' </summary>
    Private Function GenerateEcoProfileReport() As String

        Dim report As New StringBuilder
        report.AppendLine("Eco-Profile Report")
        Dim finalReport = report.ToString
        LogActivity("Eco-Profile Generated", "Generated eco-profile")
        Return finalReport
    End Function

    ''' <summary>
    ''' Records a rating-5 management feedback entry for every participant through
    ''' SendManagementFeedback, which reads ID and Name through late binding.
    ''' </summary>
    Private Sub SendManagementFeedbackToAll()
        ' The copy gives the loop a fixed list even if participantList changes while feedback is
        ' recorded.
        Dim participantProfiles = participantList.ToList()

        participantProfiles.ForEach(Sub(participant) SendManagementFeedback(participant))
        DisplayNotification("Dynamic participant management deployed")
        LogActivity("Management Deployed", "Deployed dynamic participant management")
    End Sub

    Private Function GenerateMaterialPortfolioAnalysis() As String

        Dim report As New StringBuilder
        report.AppendLine("Material Portfolio Analysis")
        report.AppendLine($"Total Materials: {inventory.Count}")
        ' Counts distinct names across all templates, which can differ from the inventory key
        ' count above.
        report.AppendLine($"Unique Contributions: {workshopTemplates.Values.SelectMany(Function(t) t.Materials).Distinct.Count}")
        Dim finalReport = report.ToString
        LogActivity("Portfolio Analyzed", "Analyzed material portfolio")
        Return finalReport
    End Function

    Private Sub EnableCalendarRangeSelection()
        ' Lets the user pick a range of up to three consecutive days.
        scheduleCalendar.MaxSelectionCount = 3
        ' These colours replace any set by StyleScheduleCalendar. Whichever method runs last wins.
        scheduleCalendar.BackColor = Color.FromArgb(225, 235, 255)
        scheduleCalendar.ForeColor = Color.FromArgb(0, 110, 140)
        DisplayNotification("Schedule presentation refined")
        LogActivity("Presentation Refined", "Refined schedule presentation")
    End Sub
End Class
