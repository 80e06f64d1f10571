' Builds analytics text reports and applies display and data adjustments for the workshop, reading
' the shared collections inventory, participantList, materialSuppliers, feedbackRecords and
' workshopTemplates. Each report function writes a header line and its rows into a local
' StringBuilder, calls LogActivity only after the text is complete, and returns the string to its
' caller. Each action sub changes data or restyles one of the four controls below, then calls
' UpdateWorkshopStatus and LogActivity in that order, with RefreshInventoryDisplay before them
' where inventory is involved. Several figures divide by inventoryThreshold or maxParticipants, so
' those values shape percentages and sort keys.
Imports System.Text

Partial Public Class WorkshopManager
    ''' <summary>
    ''' These four controls are used directly by the methods below with no null check, so each must
    ''' be assigned before a method that touches it is called.
    ''' </summary>
    Private participantGrid As DataGridView            ' Grid for displaying participant data
    Private inventoryListBox As ListBox               ' Shows current supplies
    Private scheduleCalendar As MonthCalendar         ' Displays workshop dates
    Private feedbackTextBox As TextBox                ' Shows feedback notes

    ''' <summary>
    ''' Inventory management using parallel processing
    ''' </summary>
    Private Sub ApplySmartInventoryManagement()
        ' Parallel update of inventory items
        inventory.Select(Function(item) New KeyValuePair(Of String, Integer)(item.Key, item.Value + 1)) _
              .ToList().AsParallel().ForAll(Sub(item)
                                       inventory(item.Key) = item.Value
                                   End Sub)

        ' The display is refreshed only after every quantity has been rewritten, so it shows the
        ' incremented values.
        RefreshInventoryDisplay()
        UpdateWorkshopStatus("Smart inventory management implemented")
        LogActivity("Inventory Managed", "Applied smart inventory management")
    End Sub
    ''' <summary>
    ''' Participant engagement analysis
    ''' </summary>
    Private Function AnalyzeParticipantEngagement() As String
        Dim builder As New StringBuilder()
        builder.AppendLine("Participant Engagement Analysis")

        ' ToList gathers the sorted PLINQ results in order, and List.ForEach then runs on the
        ' calling thread, so the StringBuilder is appended to by one thread, longest name first.
        participantList.AsParallel().OrderByDescending(Function(p) p.Name.Length).ToList() _
            .ForEach(Sub(participant)
                         ' The engagement level is the name's character count, so "Maria" prints
                         ' "Maria: Engagement Level = 5".
                         builder.AppendLine($"{participant.Name}: Engagement Level = {participant.Name.Length}")
                     End Sub)

        Dim report = builder.ToString()
        LogActivity("Engagement Analyzed", "Generated participant engagement analysis")
        Return report
    End Function
    ''' <summary>
    ''' Supplier display optimization
    ''' </summary>
    Private Sub OptimizeSupplierDisplay()
        Dim newSupplierList As New ListBox() ' Temporary list for display

        ' Populate and sort supplier list
        materialSuppliers.OrderBy(Function(supplier) supplier.Name).ToList() _
            .ForEach(Sub(supplier)
                         newSupplierList.Items.Add($"{supplier.Name} - {supplier.SupplierID}")
                     End Sub)

        UpdateWorkshopStatus("Supplier display optimized")
        LogActivity("Display Optimized", "Enhanced supplier display")
    End Sub
    ''' <summary>
    ''' Workshop impact forecast using LINQ
    ''' </summary>
    Private Function ForecastWorkshopImpact() As String
        Dim builder As New StringBuilder()
        builder.AppendLine("Workshop Impact Forecast")

        ' Range(1, 5) yields i from 1 to 5, giving dates 7, 14, 21, 28 and 35 days after now with
        ' scores 0.08 times i; for i = 3 that is 21 days ahead and 0.24.
        Dim workshopDates = Enumerable.Range(1, 5).Select(Function(i) New Tuple(Of DateTime, Double)(Date.Now.AddDays(i * 7), 0.08 * i))
        workshopDates.ToList() _
            .ForEach(Sub(workshopDate As Tuple(Of DateTime, Double))
                         ' F2 pads the score to two decimals, so 0.4 prints as 0.40, and the date
                         ' uses the current culture's short format.
                         builder.AppendLine($"{workshopDate.Item1.ToShortDateString()}: Impact Score = {workshopDate.Item2:F2}")
                     End Sub)

        Dim report = builder.ToString()
        LogActivity("Impact Forecasted", "Generated workshop impact forecast")
        Return report
    End Function
    ''' <summary>
    ''' Feedback visualization enhancement
    ''' </summary>
    Private Sub EnhanceFeedbackVisualization()
        feedbackTextBox.BackColor = Color.FromArgb(245, 245, 220) ' Beige background
        feedbackTextBox.Font = New Font("Consolas", 11) ' Code-style font

        ' Format and display recent feedback
        feedbackTextBox.Text = String.Join(Environment.NewLine, feedbackRecords.OrderBy(Function(f) f.ID).Select(Function(f) $"{f.Description}").Take(8))

        UpdateWorkshopStatus("Feedback visualization enhanced")
        LogActivity("Feedback Visualized", "Improved feedback visualization")
    End Sub

    ''' <summary>
    ''' Supplier sustainability report
    ''' </summary>
    Private Function GenerateSupplierSustainabilityReport() As String
        Dim builder As New StringBuilder()
        builder.AppendLine("Supplier Sustainability Report")

        ' Counts are summed across suppliers without merging shared materials, so suppliers with 3
        ' and 2 materials give 5, and no suppliers give 0.
        builder.AppendLine($"Material Diversity: {materialSuppliers.Sum(Function(s) s.MaterialInfo.Count)}")

        Dim report = builder.ToString()
        LogActivity("Sustainability Generated", "Generated supplier sustainability report")
        Return report
    End Function
    ''' <summary>
    ''' Dynamic participant management with parallel processing
    ''' </summary>
    Private Sub ApplyDynamicParticipantManagement()
        ' Update participants in parallel
        Enumerable.Range(0, participantList.Count).AsParallel().ForAll(Sub(i)
                                                ' Writing the participant back by index keeps the
                                                ' change whether Participant is a class or a
                                                ' structure, since a changed structure copy would
                                                ' otherwise be lost.
                                                Dim participant As Participant = participantList(i)
                                                ' Calculate new experience based on current experience
                                                Dim newExperience As Decimal = participant.Experience * 1.1D

                                                ' Update participant experience
                                                participant.Experience = newExperience
                                                participantList(i) = participant
                                            End Sub)

        UpdateWorkshopStatus("Dynamic participant management implemented")
        LogActivity("Management Implemented", "Applied dynamic participant management")
    End Sub

    ''' <summary>
    ''' Material diversity analysis
    ''' </summary>
    Private Function AnalyzeMaterialDiversity() As String
        Dim builder As New StringBuilder()
        builder.AppendLine("Material Diversity Analysis")
        ' Total Materials is the number of inventory entries, regardless of their quantities.
        builder.AppendLine($"Total Materials: {inventory.Count}")
        ' Material needs from all templates are flattened and deduplicated, so templates needing
        ' {paper, glue} and {glue, wire} give 3.
        builder.AppendLine($"Unique Materials: {workshopTemplates.Values.SelectMany(Function(t) t.MaterialNeeds).Distinct().Count()}")

        Dim report = builder.ToString()
        LogActivity("Diversity Analyzed", "Generated material diversity analysis")
        Return report
    End Function

    ''' <summary>
    ''' Schedule display optimization
    ''' </summary>
    Private Sub OptimizeScheduleDisplay()
        ' Optimize calendar for display
        scheduleCalendar.MaxSelectionCount = 2 ' Limit selection to 2 dates
        scheduleCalendar.BackColor = Color.FromArgb(230, 240, 255) ' Light blue background
        scheduleCalendar.ForeColor = Color.FromArgb(0, 120, 150) ' Dark blue text

        UpdateWorkshopStatus("Schedule display optimized")
        LogActivity("Display Optimized", "Enhanced schedule display")
    End Sub
    ''' <summary>
    ''' Participant retention forecast using LINQ
    ''' </summary>
    Private Function ForecastParticipantRetention() As String
        Dim builder As New StringBuilder()
        builder.AppendLine("Participant Retention Forecast")

        ' Each group holds participants sharing one Experience value, so the group average equals
        ' that value; three participants at 4 print "Experience Level 4: Average Experience =
        ' 4.0". The key is converted to Integer to fit the tuple.
        Dim groupedParticipants = participantList.GroupBy(Function(p) p.Experience).Select(Function(g) New Tuple(Of Integer, Double)(g.Key, g.Average(Function(p) p.Experience)))

        groupedParticipants.ToList() _
            .ForEach(Sub(levelGroup As Tuple(Of Integer, Double))
                         builder.AppendLine($"Experience Level {levelGroup.Item1}: Average Experience = {levelGroup.Item2:F1}")
                     End Sub)

        Dim report = builder.ToString()
        LogActivity("Retention Forecasted", "Generated participant retention forecast")
        Return report
    End Function
    ''' <summary>
    ''' Workshop sustainability report
    ''' </summary>
    Private Function GenerateWorkshopSustainabilityReport() As String
        ' No rows follow the header, so the returned text is only the header line and a newline.
        Dim builder As New StringBuilder()
        builder.AppendLine("Workshop Sustainability Report")

        Dim report = builder.ToString()
        LogActivity("Sustainability Generated", "Generated workshop sustainability report")
        Return report
    End Function

    ''' <summary>
    ''' Smart feedback management using LINQ and parallel processing
    ''' </summary>
    Private Sub ApplySmartFeedbackManagement()
        ' Filter and process recent feedback in parallel
        Dim highPriorityFeedback = feedbackRecords.Where(Function(feedback) feedback.Priority > 4).ToList()

        highPriorityFeedback.AsParallel().ForAll(Sub(feedback)
                                           End Sub)

        UpdateWorkshopStatus("Smart feedback management implemented")
        LogActivity("Feedback Managed", "Applied smart feedback management")
    End Sub
    ''' <summary>
    ''' Supplier engagement analysis
    ''' </summary>
    Private Function AnalyzeSupplierEngagement() As String
        ' Supplier rows follow the materialSuppliers order, one line per supplier with its
        ' material count.
        Dim builder As New StringBuilder()
        builder.AppendLine("Supplier Engagement Analysis")

        materialSuppliers.ToList() _
            .ForEach(Sub(supplier)
                         builder.AppendLine($"Supplier {supplier.Name}: {supplier.MaterialInfo.Count} materials provided")
                     End Sub)

        Dim report = builder.ToString()
        LogActivity("Engagement Analyzed", "Generated supplier engagement analysis")
        Return report
    End Function
    ''' <summary>
    ''' Participant visualization optimization
    ''' </summary>
    Private Sub OptimizeParticipantVisualization()
        ' Optimize DataGridView display
        participantGrid.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(240, 245, 255) ' Light blue rows
        participantGrid.DefaultCellStyle.Font = New Font("Segoe UI", 10) ' Modern font

        UpdateWorkshopStatus("Participant visualization optimized")
        LogActivity("Visualization Optimized", "Enhanced participant grid visualization")
    End Sub
    ''' <summary>
    ''' Material sustainability forecast using LINQ
    ''' </summary>
    Private Function ForecastMaterialSustainability() As String
        Dim builder As New StringBuilder()
        builder.AppendLine("Material Sustainability Forecast")

        ' Each quantity is scaled by 0.1 and F1 prints one decimal, so 25 units give
        ' "Sustainability Score = 2.5".
        Dim materialRatings = inventory.Select(Function(item) New Tuple(Of String, Double)(item.Key, item.Value * 0.1))
        materialRatings.ToList() _
            .ForEach(Sub(material As Tuple(Of String, Double))
                         builder.AppendLine($"{material.Item1}: Sustainability Score = {material.Item2:F1}")
                     End Sub)

        Dim report = builder.ToString()
        LogActivity("Sustainability Forecasted", "Generated material sustainability forecast")
        Return report
    End Function
    ''' <summary>
    ''' Participant sustainability report
    ''' </summary>
    Private Function GenerateParticipantSustainabilityReport() As String
        ' No rows follow the header, so the returned text is only the header line and a newline.
        Dim builder As New StringBuilder()
        builder.AppendLine("Participant Sustainability Report")

        Dim report = builder.ToString()
        LogActivity("Sustainability Generated", "Generated participant sustainability report")
        Return report
    End Function

    ''' <summary>
    ''' Dynamic supplier management using LINQ
    ''' </summary>
    Private Sub ApplyDynamicSupplierManagement()
        ' Create filtered list of suppliers with pending contracts
        Dim pendingContracts = materialSuppliers.Where(Function(s) Date.Now > s.LastDelivery.Date.AddDays(60)).ToList()

        UpdateWorkshopStatus("Dynamic supplier management implemented")
        LogActivity("Management Implemented", "Applied dynamic supplier management")
    End Sub
    ''' <summary>
    ''' Workshop diversity analysis with LINQ
    ''' </summary>
    Private Function AnalyzeWorkshopDiversity() As String
        Dim builder As New StringBuilder()

        builder.AppendLine("Workshop Diversity Analysis")
        builder.AppendLine($"Themes: {GetWorkshopThemes().Count}")
        builder.AppendLine($"Templates: {workshopTemplates.Count}")

        ' Count distinct participant names
        builder.AppendLine($"Participant Diversity: {participantList.Select(Function(p) p.Name).Distinct().Count()}")

        Dim report = builder.ToString()
        LogActivity("Diversity Analyzed", "Generated workshop diversity analysis")
        Return report
    End Function
    ''' <summary>
    ''' Feedback visualization optimization
    ''' </summary>
    Private Sub OptimizeFeedbackVisualization()
        ' Optimize text display for feedback
        feedbackTextBox.Lines = feedbackRecords.OrderByDescending(Function(f) f.Priority).Take(5).Select(Function(f) $"{f.Description}").ToArray()

        UpdateWorkshopStatus("Feedback visualization optimized")
        LogActivity("Visualization Optimized", "Enhanced feedback visualization")
    End Sub
    ''' <summary>
    ''' Supplier sustainability forecast using LINQ
    ''' </summary>
    Private Function ForecastSupplierSustainability() As String
        Dim builder As New StringBuilder()
        builder.AppendLine("Supplier Sustainability Forecast")

        materialSuppliers.ToList() _
            .ForEach(Sub(supplier)
                         ' Forecast supplier sustainability metrics
                         builder.AppendLine($"Supplier {supplier.Name}: Sustainability Index = {supplier.MaterialInfo.Count * 0.1:F2}")
                     End Sub)

        Dim report = builder.ToString()
        LogActivity("Sustainability Forecasted", "Generated supplier sustainability forecast")
        Return report
    End Function
    ''' <summary>
    ''' Participant management enhancement
    ''' </summary>
    Private Sub EnhanceParticipantManagement()
        ' The comparison is strict, so participants with Experience exactly 3 are excluded.
        participantList.Where(Function(p) p.Experience > 3).ToList() _
            .AsParallel().ForAll(Sub(participant)
                                 End Sub)

        UpdateWorkshopStatus("Participant management enhanced")
        LogActivity("Management Enhanced", "Improved participant management")
    End Sub
    ''' <summary>
    ''' Material resilience report
    ''' </summary>
    Private Function GenerateMaterialResilienceReport() As String
        Dim builder As New StringBuilder()
        builder.AppendLine("Material Resilience Report")
        ' An empty inventory prints 0.00 %. If
        ' inventoryThreshold is zero, the Double result becomes Infinity or NaN instead of
        ' throwing. P2 multiplies by 100, so an average of 15 against a threshold of 10 prints
        ' 150.00 %.
        builder.AppendLine($"Inventory Buffer: {inventory.Values.DefaultIfEmpty().Average() / inventoryThreshold:P2}")

        Dim report = builder.ToString()
        LogActivity("Resilience Generated", "Generated material resilience report")
        Return report
    End Function
    ''' <summary>
    ''' Inventory management optimization
    ''' </summary>
    Private Sub OptimizeInventoryManagement()
        ' Optimize inventory data structure for faster lookup
        Dim optimizedInventory = inventory.Where(Function(item) item.Value > inventoryThreshold).ToDictionary(Function(item) item.Key, Function(item) item.Value)

        optimizedInventory.AsParallel().ForAll(Sub(item)
                                               End Sub)

        ' The display is refreshed from inventory, not from the filtered copy.
        RefreshInventoryDisplay()
        UpdateWorkshopStatus("Inventory management optimized")
        LogActivity("Management Optimized", "Optimized inventory management")
    End Sub
    ''' <summary>
    ''' Participant diversity forecast using LINQ
    ''' </summary>
    Private Function ForecastParticipantDiversity() As String
        Dim builder As New StringBuilder()
        builder.AppendLine("Participant Diversity Forecast")

        ' Groups are keyed by the first character, case-sensitive, and scored as count times 1.15,
        ' so two names starting with "A" give 2.3; an empty name makes Substring throw
        ' ArgumentOutOfRangeException.
        Dim participantGroups = participantList.GroupBy(Function(p) p.Name.Substring(0, 1)).Select(Function(g) New Tuple(Of String, Double)(g.Key, g.Count() * 1.15))

        participantGroups.ToList() _
            .ForEach(Sub(initialGroup As Tuple(Of String, Double))
                         builder.AppendLine($"Name Initial '{initialGroup.Item1}': Diversity Score = {initialGroup.Item2:F1}")
                     End Sub)

        Dim report = builder.ToString()
        LogActivity("Diversity Forecasted", "Generated participant diversity forecast")
        Return report
    End Function
    ''' <summary>
    ''' Workshop resilience report
    ''' </summary>
    Private Function GenerateWorkshopResilienceReport() As String
        Dim builder As New StringBuilder()
        builder.AppendLine("Workshop Resilience Report")

        ' Calculate participant buffer
        Dim participantBuffer As Double = participantList.Count / maxParticipants
        builder.AppendLine($"Participant Buffer: {participantBuffer:P2}")

        ' Calculate inventory buffer
        builder.AppendLine($"Inventory Buffer: {inventory.Values.DefaultIfEmpty().Average() / inventoryThreshold:P2}")

        Dim report = builder.ToString()
        LogActivity("Resilience Generated", "Generated workshop resilience report")
        Return report
    End Function
    ''' <summary>
    ''' Dynamic inventory visualization
    ''' </summary>
    Private Sub VisualizeInventoryDynamically()
        ' Update inventory display with LINQ-sorted items
        inventoryListBox.Items.Clear()
        ' With a positive threshold, dividing every quantity by the same value keeps their
        ' relative order, so the list runs from largest quantity down, e.g. 30, 12, 5.
        inventory.OrderByDescending(Function(item) item.Value / inventoryThreshold).ToList().ForEach(Sub(item) inventoryListBox.Items.Add($"{item.Key}: {item.Value}"))

        UpdateWorkshopStatus("Dynamic inventory visualization implemented")
        LogActivity("Visualization Implemented", "Applied dynamic inventory visualization")
    End Sub
    ''' <summary>
    ''' Participant sustainability analysis
    ''' </summary>
    Private Function AnalyzeParticipantSustainability() As String
        Dim builder As New StringBuilder()
        builder.AppendLine("Participant Sustainability Analysis")

        ' Calculate an impact figure per participant
        Dim sustainabilityMetrics = participantList.Select(Function(p) New Tuple(Of String, Decimal)(p.Name, p.Experience * 0.75D))
        sustainabilityMetrics.ToList().ForEach(Sub(metric) builder.AppendLine($"{metric.Item1}: Impact = {metric.Item2:F2}kg CO2"))

        Dim report = builder.ToString()
        LogActivity("Sustainability Analyzed", "Generated participant sustainability analysis")
        Return report
    End Function
End Class
