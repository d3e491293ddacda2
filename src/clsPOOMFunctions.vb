' Maps Pocket Outlook contacts, appointments and tasks to and from ADO.NET DataRows through the
' InTheHand.PocketOutlook library, using the one shared OutlookApplication session in PO. Table
' schemas come from reflection: GenerateTable makes one column per public property of an item
' type, and LoadItems and LoadOneItem fill rows by reading those properties in the same order.
' Appointments and tasks are written back by fixed cell positions (the order fldApp and fldTask
' list), with one overload per recurrence shape that copies a pattern structure onto the item's
' RecurrencePattern; contacts are written back by reflection. Create methods save a new item and
' put its Oid in cell 0, and update methods look the item up by that Oid, so a row must come from
' a load or a create before it can be updated. Every create and update method catches any
' exception and returns False, while the load and delete methods let exceptions reach the caller.
Imports System.Reflection
Imports System.Object
Imports System.Data
Imports System.Windows.Forms
Imports InTheHand
Imports InTheHand.PocketOutlook
''' <summary>
''' Instance methods (table building, loading, contact writes, deletion) and Shared methods
''' (appointment and task writes) all go through the same PO, so they can be mixed freely; instances
''' hold no state of their own.
''' </summary>
Public Class clsPOOMFunctions
    ''' <summary>
    ''' A single OutlookApplication shared by every instance and by all Shared methods of this
    ''' class. Dispose lets it go and puts a new one in its place.
    ''' </summary>
    Public Shared PO As OutlookApplication = New OutlookApplication
    ''' <summary>
    ''' Selects the item kind in GenerateTable, DeleteItem, LoadItems and LoadOneItem; the implicit
    ''' values make CONTACT 0, APPOINTMENT 1 and TASK 2. Inside this class the name Type means this
    ''' enum, not System.Type.
    ''' </summary>
    Public Enum Type
        CONTACT
        APPOINTMENT
        TASK
    End Enum
    ''' <summary>
    ''' Builds an empty schema table for one item kind by reflecting over the runtime type of a
    ''' freshly created item. Each public property becomes a column whose name and caption are the
    ''' property name and whose DataType is the property's type, in the order GetProperties returns
    ''' them. Any value outside the three enum members falls through the Select, and the function
    ''' returns Nothing.
    ''' </summary>
    Public Function GenerateTable(ByVal Type As Type) As DataTable
        Select Case Type
            Case clsPOOMFunctions.Type.CONTACT
                Dim table As New DataTable()
                Dim column As DataColumn
                table.TableName = "Contacts"
                Dim con As Contact
                ' The created contact only supplies its type for GetProperties; it is never saved.
                con = PO.CreateContact
                Dim PropertyList() As PropertyInfo
                PropertyList = con.GetType.GetProperties
                Dim i As Integer
                For i = 0 To PropertyList.GetLength(0) - 1
                    ' Columns.Add with no arguments adds a column with a default name, which the
                    ' next lines replace. Column i therefore describes property i, and the
                    ' index-based writers and loaders depend on that.
                    column = table.Columns.Add
                    column.ColumnName = PropertyList(i).Name
                    column.DataType = PropertyList(i).PropertyType
                    column.Caption = PropertyList(i).Name
                    column = Nothing
                Next
                Return table
            ' Same construction over an Appointment, giving the table name Appointments.
            Case clsPOOMFunctions.Type.APPOINTMENT
                Dim table As New DataTable()
                Dim column As DataColumn
                table.TableName = "Appointments"
                Dim con As Appointment
                con = PO.CreateAppointment
                Dim PropertyList() As PropertyInfo
                PropertyList = con.GetType.GetProperties
                Dim i As Integer
                For i = 0 To PropertyList.GetLength(0) - 1
                    column = table.Columns.Add
                    column.ColumnName = PropertyList(i).Name
                    column.DataType = PropertyList(i).PropertyType
                    column.Caption = PropertyList(i).Name
                    column = Nothing
                Next
                Return table
            ' Same construction over a Task, giving the table name Tasks.
            Case clsPOOMFunctions.Type.TASK
                Dim table As New DataTable()
                Dim column As DataColumn
                table.TableName = "Tasks"
                Dim con As Task
                con = PO.CreateTask
                Dim PropertyList() As PropertyInfo
                PropertyList = con.GetType.GetProperties
                Dim i As Integer
                For i = 0 To PropertyList.GetLength(0) - 1
                    column = table.Columns.Add
                    column.ColumnName = PropertyList(i).Name
                    column.DataType = PropertyList(i).PropertyType
                    column.Caption = PropertyList(i).Name
                    column = Nothing
                Next
                Return table
        End Select
    End Function
    ''' <summary>
    ''' Returns a detached row with GenerateTable's schema for the kind. Each call builds a new
    ''' table, so the row belongs to that throwaway table: Rows.Add on another table rejects it, and
    ''' its values have to be copied or imported instead.
    ''' </summary>
    Public Function GenerateDatarow(ByVal type As clsPOOMFunctions.Type) As DataRow
        Return Me.GenerateTable(type).NewRow
    End Function
    ''' <summary>
    ''' Creates and saves a daily recurring appointment from a row laid out as fldApp (1 subject, 2
    ''' location, 3 start, 5 end, 6 all-day, 9 to 12 reminder, 13 categories, 14 meeting status, 15
    ''' recipients, 16 busy status, 17 sensitivity), then stores the new Oid in cell 0. Cells 4, 7,
    ''' 8 and from 18 on are not read. It returns False if any conversion or library call throws,
    ''' and in that case cell 0 keeps its old value.
    ''' </summary>
    Public Shared Function CreateAppointment(ByRef drow As System.Data.DataRow _
    , ByVal PatternType As Daily) As Boolean
        Try
            Dim App As Appointment
            App = PO.CreateAppointment()
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            ' For a timed appointment, Start and End come from cells 3 and 5, and the duration in
            ' cell 4 is ignored. An all-day row sets only the flag, so start and end stay at the
            ' values the new item already has.
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = App.RecurrencePattern
            Pattern.RecurrenceType = RecurrenceType.uDAILY
            ' End condition in priority order: an end date other than the unset Date (#12:00:00
            ' AM# equals an unset Date), then NeverEnding, then a nonzero occurrence count, which
            ' the ElseIf treats as True. Example: WithEndDate unset, NeverEnding False and
            ' WithOccurences 10 sets Occurrences to 10. If none of the three is set, no end
            ' condition is written.
            If PatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = PatternType.PatternDuration.WithEndDate
            ElseIf PatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = PatternType.PatternDuration.NeverEnding
            ElseIf PatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = PatternType.PatternDuration.WithOccurences
            End If
            Pattern.StartTime = PatternType.StartTime
            Pattern.EndTime = PatternType.EndTime
            Pattern.Interval = PatternType.Interval
            ' An unset PatternStartDate falls back to StartTime, so a caller can leave the pattern
            ' start empty and still get a start on the pattern.
            If PatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = PatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = PatternType.StartTime
            End If
            ' Options, sound file and lead time are copied only when cell 9 is True. Cell 11 must
            ' convert to Integer (for example a sum of ReminderOptions flags), and cell 12 must
            ' hold a TimeSpan or the CType throws. When cell 9 is False, ReminderSet is written as
            ' False and cells 10 to 12 are ignored.
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            ' Cell 14 is compared with MeetingStatus.uMEETING (1). Only then is cell 15 read, and
            ' it must hold a PocketOutlook RecipientCollection, otherwise the CType throws and the
            ' method returns False. Rows that are not meetings leave the item's recipients as they
            ' are.
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ' Clearing first makes the item's list an exact copy of cell 15 instead of an
                ' addition to it.
                ReciA.Clear()
                For Each SourceReci In ReciS
                    ' Each recipient is added by name and then given the source recipient's
                    ' address.
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            ' Cells 16 and 17 are converted through this class's BusyStatus and Sensitivity enums.
            ' For example, 2 in cell 16 gives uBUSY and 2 in cell 17 gives uPRIVATE.
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            ' The Oid is read only after Save, so cell 0 is written last. The write reaches the
            ' caller because DataRow is a reference type; ByRef is not what makes it visible.
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same row layout and steps as the Daily overload; the pattern is weekly and also takes
    ''' DayOfWeekMask from the Weekly structure.
    ''' </summary>
    Public Shared Function CreateAppointment(ByRef drow As System.Data.DataRow _
    , ByVal PatternType As Weekly) As Boolean
        Try
            Dim App As Appointment
            App = PO.CreateAppointment()
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = App.RecurrencePattern
            Pattern.RecurrenceType = RecurrenceType.uWEEKLY
            If PatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = PatternType.PatternDuration.WithEndDate
            ElseIf PatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = PatternType.PatternDuration.NeverEnding
            ElseIf PatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = PatternType.PatternDuration.WithOccurences
            End If
            Pattern.StartTime = PatternType.StartTime
            Pattern.EndTime = PatternType.EndTime
            Pattern.Interval = PatternType.Interval
            ' DayOfWeekMask is the library's DaysOfWeek value and is copied unchanged; the Weekly
            ' structure does not check it.
            Pattern.DayOfWeekMask = PatternType.DayOfWeekMask
            If PatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = PatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = PatternType.StartTime
            End If
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ReciA.Clear()
                For Each SourceReci In ReciS
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same row layout and steps as the Daily overload, with a monthly pattern that also takes
    ''' DayOfMonth.
    ''' </summary>
    Public Shared Function CreateAppointment(ByRef drow As System.Data.DataRow _
    , ByVal PatternType As Monthly) As Boolean
        Try
            Dim App As Appointment
            App = PO.CreateAppointment()
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = App.RecurrencePattern
            Pattern.RecurrenceType = RecurrenceType.uMONTHLY
            If PatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = PatternType.PatternDuration.WithEndDate
            ElseIf PatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = PatternType.PatternDuration.NeverEnding
            ElseIf PatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = PatternType.PatternDuration.WithOccurences
            End If
            Pattern.StartTime = PatternType.StartTime
            Pattern.EndTime = PatternType.EndTime
            Pattern.Interval = PatternType.Interval
            ' DayOfMonth is passed through unchecked; the Monthly structure does not limit it to 1
            ' to 31.
            Pattern.DayOfMonth = PatternType.DayOfMonth
            If PatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = PatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = PatternType.StartTime
            End If
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ReciA.Clear()
                For Each SourceReci In ReciS
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same row layout and steps as the Daily overload, with a monthly pattern keyed by week
    ''' instance and weekday mask instead of a day number.
    ''' </summary>
    Public Shared Function CreateAppointment(ByRef drow As System.Data.DataRow _
    , ByVal PatternType As MonthlyNth) As Boolean
        Try
            Dim App As Appointment
            App = PO.CreateAppointment()
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = App.RecurrencePattern
            Pattern.RecurrenceType = RecurrenceType.uMONTHLY_NTH
            If PatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = PatternType.PatternDuration.WithEndDate
            ElseIf PatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = PatternType.PatternDuration.NeverEnding
            ElseIf PatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = PatternType.PatternDuration.WithOccurences
            End If
            Pattern.StartTime = PatternType.StartTime
            Pattern.EndTime = PatternType.EndTime
            Pattern.Interval = PatternType.Interval
            ' CInt turns the InstanceWeek member into its number, for example THIRDWEEK gives 3
            ' and LASTWEEK gives 5.
            Pattern.Instance = CInt(PatternType.Instance)
            Pattern.DayOfWeekMask = PatternType.DayOfWeekMask
            If PatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = PatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = PatternType.StartTime
            End If
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ReciA.Clear()
                For Each SourceReci In ReciS
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same row layout and steps as the Daily overload, with a yearly pattern given by month and
    ''' day. Yearly has no Interval field, so Pattern.Interval is not written.
    ''' </summary>
    Public Shared Function CreateAppointment(ByRef drow As System.Data.DataRow _
    , ByVal PatternType As Yearly) As Boolean
        Try
            Dim App As Appointment
            App = PO.CreateAppointment()
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = App.RecurrencePattern
            Pattern.RecurrenceType = RecurrenceType.uYEARLY
            If PatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = PatternType.PatternDuration.WithEndDate
            ElseIf PatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = PatternType.PatternDuration.NeverEnding
            ElseIf PatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = PatternType.PatternDuration.WithOccurences
            End If
            Pattern.StartTime = PatternType.StartTime
            Pattern.EndTime = PatternType.EndTime
            ' MonthList values are month numbers, so MARCH becomes 3 here.
            Pattern.MonthOfYear = CInt(PatternType.MonthOfYear)
            Pattern.DayOfMonth = PatternType.DayOfMonth
            If PatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = PatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = PatternType.StartTime
            End If
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ReciA.Clear()
                For Each SourceReci In ReciS
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same row layout and steps as the Daily overload, with a yearly pattern given by month, week
    ''' instance and weekday mask; no Interval is written.
    ''' </summary>
    Public Shared Function CreateAppointment(ByRef drow As System.Data.DataRow _
    , ByVal PatternType As YearlyNth) As Boolean
        Try
            Dim App As Appointment
            App = PO.CreateAppointment()
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = App.RecurrencePattern
            Pattern.RecurrenceType = RecurrenceType.uYEARLY_NTH
            If PatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = PatternType.PatternDuration.WithEndDate
            ElseIf PatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = PatternType.PatternDuration.NeverEnding
            ElseIf PatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = PatternType.PatternDuration.WithOccurences
            End If
            Pattern.StartTime = PatternType.StartTime
            Pattern.EndTime = PatternType.EndTime
            ' Both enums pass through CInt, for example DECEMBER gives 12 and FIRSTWEEK gives 1.
            Pattern.MonthOfYear = CInt(PatternType.MonthOfYear)
            Pattern.Instance = CInt(PatternType.Instance)
            Pattern.DayOfWeekMask = PatternType.DayOfWeekMask
            If PatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = PatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = PatternType.StartTime
            End If
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ReciA.Clear()
                For Each SourceReci In ReciS
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates and saves a non-recurring appointment from the same fldApp row layout.
    ''' RecurrencePattern is never touched.
    ''' </summary>
    Public Shared Function CreateAppointment(ByRef drow As System.Data.DataRow) _
    As Boolean
        Try
            Dim App As Appointment
            App = PO.CreateAppointment()
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            ' When cell 7 marks the row as recurring, a message box is shown, but the method goes
            ' on and saves the appointment without a pattern. A recurring appointment needs one of
            ' the pattern overloads.
            If drow(7) = True Then
                MessageBox.Show("Bitte geben sie einen Wiederholungstyp an!")
            End If
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ReciA.Clear()
                For Each SourceReci In ReciS
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates and saves a daily recurring task from a row laid out as fldTask (1 subject, 2
    ''' importance, 3 complete, 5 start, 6 due, 9 to 12 reminder, 13 categories, 14 sensitivity, 15
    ''' team task, 16 body), then stores the new Oid in cell 0. Cells 4, 7, 8 and 17 on are not
    ''' read. Unlike the appointment writers, task patterns get no StartTime or EndTime.
    ''' </summary>
    Public Shared Function CreateTask(ByRef drow As System.Data.DataRow _
    , ByVal PatternType As Daily) As Boolean
        Try
            Dim Task As Task
            Task = PO.CreateTask()
            Task.Subject = CStr(drow(1))
            ' Importance goes through CInt without checking. The local Importance enum lists 0
            ' low, 1 normal and 2 high.
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            ' At most one date is written: the start date when cell 5 differs from "00:00:00",
            ' otherwise the due date when cell 6 differs from it. If both cells match, neither
            ' date is set.
            If Not drow(5) = "00:00:00" Then
                Task.StartDate = CDate(drow(5))
            ElseIf Not drow(6) = "00:00:00" Then
                Task.DueDate = CDate(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = Task.RecurrencePattern
            Pattern.RecurrenceType = PocketOutlook.RecurrenceType.uDAILY
            If PatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = PatternType.PatternDuration.WithEndDate
            ElseIf PatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = PatternType.PatternDuration.NeverEnding
            ElseIf PatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = PatternType.PatternDuration.WithOccurences
            End If
            Pattern.Interval = PatternType.Interval
            If PatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = PatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = PatternType.StartTime
            End If
            ' Tasks take an absolute reminder moment from cell 12 via CDate, while appointments
            ' take a TimeSpan lead time from that cell.
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            ' Sensitivity is passed as a plain integer; the local Sensitivity enum lists 0 normal
            ' and 2 private.
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as the Daily task overload, except that start and due dates are both written and the
    ''' weekly pattern also takes DayOfWeekMask.
    ''' </summary>
    Public Shared Function CreateTask(ByRef drow As System.Data.DataRow _
    , ByVal PatternType As Weekly) As Boolean
        Try
            Dim Task As Task
            Task = PO.CreateTask()
            Task.Subject = CStr(drow(1))
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            ' Both dates are required here: a DBNull or a value that is not a date in cell 5 or 6
            ' makes CDate throw, and the method returns False.
            Task.StartDate = CDate(drow(5))
            Task.DueDate = CDate(drow(6))
            Dim Pattern As RecurrencePattern
            Pattern = Task.RecurrencePattern
            Pattern.RecurrenceType = PocketOutlook.RecurrenceType.uWEEKLY
            If PatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = PatternType.PatternDuration.WithEndDate
            ElseIf PatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = PatternType.PatternDuration.NeverEnding
            ElseIf PatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = PatternType.PatternDuration.WithOccurences
            End If
            Pattern.Interval = PatternType.Interval
            Pattern.DayOfWeekMask = PatternType.DayOfWeekMask
            If PatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = PatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = PatternType.StartTime
            End If
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Monthly task: same steps as the Weekly task overload, with Interval and DayOfMonth as the
    ''' pattern settings.
    ''' </summary>
    Public Shared Function CreateTask(ByRef drow As System.Data.DataRow _
    , ByVal PatternType As Monthly) As Boolean
        Try
            Dim Task As Task
            Task = PO.CreateTask()
            Task.Subject = CStr(drow(1))
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            Task.StartDate = CDate(drow(5))
            Task.DueDate = CDate(drow(6))
            Dim Pattern As RecurrencePattern
            Pattern = Task.RecurrencePattern
            Pattern.RecurrenceType = PocketOutlook.RecurrenceType.uMONTHLY
            If PatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = PatternType.PatternDuration.WithEndDate
            ElseIf PatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = PatternType.PatternDuration.NeverEnding
            ElseIf PatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = PatternType.PatternDuration.WithOccurences
            End If
            Pattern.Interval = PatternType.Interval
            Pattern.DayOfMonth = PatternType.DayOfMonth
            If PatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = PatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = PatternType.StartTime
            End If
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Monthly task keyed by week instance and weekday mask; both dates from cells 5 and 6 are
    ''' required.
    ''' </summary>
    Public Shared Function CreateTask(ByRef drow As System.Data.DataRow _
    , ByVal PatternType As MonthlyNth) As Boolean
        Try
            Dim Task As Task
            Task = PO.CreateTask()
            Task.Subject = CStr(drow(1))
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            Task.StartDate = CDate(drow(5))
            Task.DueDate = CDate(drow(6))
            Dim Pattern As RecurrencePattern
            Pattern = Task.RecurrencePattern
            Pattern.RecurrenceType = PocketOutlook.RecurrenceType.uMONTHLY_NTH
            If PatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = PatternType.PatternDuration.WithEndDate
            ElseIf PatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = PatternType.PatternDuration.NeverEnding
            ElseIf PatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = PatternType.PatternDuration.WithOccurences
            End If
            Pattern.Interval = PatternType.Interval
            ' InstanceWeek goes through CInt, so SECONDWEEK gives 2.
            Pattern.Instance = CInt(PatternType.Instance)
            Pattern.DayOfWeekMask = PatternType.DayOfWeekMask
            If PatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = PatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = PatternType.StartTime
            End If
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Yearly task given by month and day; no Interval is written, because the Yearly structure has
    ''' none.
    ''' </summary>
    Public Shared Function CreateTask(ByRef drow As System.Data.DataRow _
    , ByVal PatternType As Yearly) As Boolean
        Try
            Dim Task As Task
            Task = PO.CreateTask()
            Task.Subject = CStr(drow(1))
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            Task.StartDate = CDate(drow(5))
            Task.DueDate = CDate(drow(6))
            Dim Pattern As RecurrencePattern
            Pattern = Task.RecurrencePattern
            Pattern.RecurrenceType = PocketOutlook.RecurrenceType.uYEARLY
            If PatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = PatternType.PatternDuration.WithEndDate
            ElseIf PatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = PatternType.PatternDuration.NeverEnding
            ElseIf PatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = PatternType.PatternDuration.WithOccurences
            End If
            ' MonthList goes through CInt, so JULY gives 7.
            Pattern.MonthOfYear = CInt(PatternType.MonthOfYear)
            Pattern.DayOfMonth = PatternType.DayOfMonth
            If PatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = PatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = PatternType.StartTime
            End If
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Yearly task given by month, week instance and weekday mask; both dates from cells 5 and 6
    ''' are required.
    ''' </summary>
    Public Shared Function CreateTask(ByRef drow As System.Data.DataRow _
    , ByVal PatternType As YearlyNth) As Boolean
        Try
            Dim Task As Task
            Task = PO.CreateTask()
            Task.Subject = CStr(drow(1))
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            Task.StartDate = CDate(drow(5))
            Task.DueDate = CDate(drow(6))
            Dim Pattern As RecurrencePattern
            Pattern = Task.RecurrencePattern
            Pattern.RecurrenceType = PocketOutlook.RecurrenceType.uYEARLY_NTH
            If PatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = PatternType.PatternDuration.WithEndDate
            ElseIf PatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = PatternType.PatternDuration.NeverEnding
            ElseIf PatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = PatternType.PatternDuration.WithOccurences
            End If
            Pattern.MonthOfYear = CInt(PatternType.MonthOfYear)
            Pattern.Instance = CInt(PatternType.Instance)
            Pattern.DayOfWeekMask = PatternType.DayOfWeekMask
            If PatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = PatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = PatternType.StartTime
            End If
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates and saves a non-recurring task from the fldTask layout. Unlike the appointment
    ''' counterpart, it does not look at cell 7.
    ''' </summary>
    Public Shared Function CreateTask(ByRef drow As System.Data.DataRow) As Boolean
        Try
            Dim Task As Task
            Task = PO.CreateTask()
            Task.Subject = CStr(drow(1))
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            Task.StartDate = CDate(drow(5))
            Task.DueDate = CDate(drow(6))
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates and saves a contact by copying row cells onto Contact properties by position through
    ''' reflection, then stores the new Oid in cell 0. The row must have GenerateTable's CONTACT
    ''' column order, for example a row from GenerateDatarow(Type.CONTACT). DBNull cells leave those
    ''' properties at their new-item values. A cell the property cannot accept makes SetValue throw,
    ''' and the method returns False.
    ''' </summary>
    Public Function CreateItem(ByRef drow As System.Data.DataRow) As Boolean
        Try
            Dim CON As Contact
            ' Only this object's type is used for GetProperties, and the same object then receives
            ' the values and is saved.
            CON = PO.CreateContact()
            Dim PropertyArray() As PropertyInfo
            PropertyArray = CON.GetType.GetProperties
            Dim i As Integer
            ' Starts at 1 because cell 0 is the Oid, which is filled in after Save. Stops one short
            ' of the last property, Application, as UpdateContact does.
            For i = 1 To PropertyArray.GetLength(0) - 2
                If Not TypeOf drow(i) Is DBNull Then
                    PropertyArray(i).SetValue(CON, drow(i), Nothing)
                End If
            Next
            CON.Save()
            drow(0) = CON.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Pattern settings for the MonthlyNth overloads. Each field is copied straight onto the
    ''' RecurrencePattern, and an unset PatternStartDate falls back to StartTime.
    ''' </summary>
    Public Structure MonthlyNth
        Dim PatternDuration As PatternDuration
        Dim StartTime As Date
        Dim EndTime As Date
        Dim PatternStartDate As Date
        Dim Interval As Integer
        Dim Instance As InstanceWeek
        Dim DayOfWeekMask As DaysOfWeek
    End Structure
    ''' <summary>
    ''' End condition shared by all pattern structures. The writers test WithEndDate, then
    ''' NeverEnding, then WithOccurences, so when more than one is set only the first set one takes
    ''' effect.
    ''' </summary>
    Public Structure PatternDuration
        Private _NeverEnding As Boolean
        Private _WithEndDate As Date
        Private _WithOccurences As Integer
        Public Property NeverEnding() As Boolean
            Get
                Return Me._NeverEnding
            End Get
            Set(ByVal Value As Boolean)
                Me._NeverEnding = Value
            End Set
        End Property
        Public Property WithEndDate() As Date
            Get
                Return Me._WithEndDate
            End Get
            Set(ByVal Value As Date)
                Me._WithEndDate = Value
            End Set
        End Property
        Public Property WithOccurences() As Integer
            Get
                Return Me._WithOccurences
            End Get
            Set(ByVal Value As Integer)
                ' Accepts 1 to 999. Any other value shows a message box and keeps the previous
                ' value, so setting 1000 on a fresh structure leaves 0 and the writers skip the
                ' occurrence branch.
                If Value > 0 And Value < 1000 Then
                    Me._WithOccurences = Value
                Else : MessageBox.Show("Bitte einen Wert zwischen 1 und 999, inklusive, eingeben!")
                End If
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Public fields copied by the Weekly overloads; Interval and DayOfWeekMask are passed on
    ''' without checks.
    ''' </summary>
    Public Structure Weekly
        Dim PatternDuration As PatternDuration
        Dim StartTime As Date
        Dim EndTime As Date
        Dim PatternStartDate As Date
        Dim Interval As Integer
        Dim DayOfWeekMask As DaysOfWeek
    End Structure
    ''' <summary>
    ''' Converted with CInt for Pattern.Instance: FIRSTWEEK to FOURTHWEEK give 1 to 4, and LASTWEEK
    ''' gives 5.
    ''' </summary>
    Public Enum InstanceWeek
        FIRSTWEEK = 1
        SECONDWEEK = 2
        THIRDWEEK = 3
        FOURTHWEEK = 4
        LASTWEEK = 5
    End Enum
    ''' <summary>
    ''' Month numbers 1 to 12, passed with CInt to Pattern.MonthOfYear.
    ''' </summary>
    Public Enum MonthList
        JANUARY = 1
        FEBRUARY = 2
        MARCH = 3
        APRIL = 4
        MAY = 5
        JUNE = 6
        JULY = 7
        AUGUST = 8
        SEPTEMBER = 9
        OCTOBER = 10
        NOVEMBER = 11
        DECEMBER = 12
    End Enum
    ''' <summary>
    ''' Pattern settings for the Monthly overloads; DayOfMonth is an unchecked Integer.
    ''' </summary>
    Public Structure Monthly
        Dim PatternDuration As PatternDuration
        Dim StartTime As Date
        Dim EndTime As Date
        Dim PatternStartDate As Date
        Dim Interval As Integer
        Dim DayOfMonth As Integer
    End Structure
    ''' <summary>
    ''' Pattern settings for the Yearly overloads. There is no Interval field, which is why those
    ''' overloads write none.
    ''' </summary>
    Public Structure Yearly
        Dim PatternDuration As PatternDuration
        Dim StartTime As Date
        Dim EndTime As Date
        Dim PatternStartDate As Date
        Dim DayOfMonth As Integer
        Dim MonthOfYear As MonthList
    End Structure
    ''' <summary>
    ''' Pattern settings for the YearlyNth overloads, combining MonthOfYear with Instance and
    ''' DayOfWeekMask.
    ''' </summary>
    Public Structure YearlyNth
        Dim PatternDuration As PatternDuration
        Dim StartTime As Date
        Dim EndTime As Date
        Dim PatternStartDate As Date
        Dim Instance As InstanceWeek
        Dim DayOfWeekMask As DaysOfWeek
        Dim MonthOfYear As MonthList
    End Structure
    ''' <summary>
    ''' Used to convert cell 16 of appointment rows before assignment: 0 free, 1 tentative, 2 busy,
    ''' 3 out of office.
    ''' </summary>
    Public Enum BusyStatus
        uBUSY = 2
        uFREE = 0
        uOUTOFOFFICE = 3
        uTENTATIVE = 1
    End Enum
    ''' <summary>
    ''' Numeric scale for the task importance cell; the writers pass that cell with CInt and do not
    ''' go through this enum.
    ''' </summary>
    Public Enum Importance
        uHIGH = 2
        uLOW = 0
        uNORMAL = 1
    End Enum
    ''' <summary>
    ''' Cell 14 of appointment rows is compared with uMEETING (1); any other value, 0 included,
    ''' skips the recipient copy.
    ''' </summary>
    Public Enum MeetingStatus
        uMEETING = 1
        uNONMEETING = 0
    End Enum
    ''' <summary>
    ''' The values are distinct powers of two, so they combine with Or; for example uLED Or uSOUND
    ''' gives 9, which cell 11 can carry.
    ''' </summary>
    Public Enum ReminderOptions
        uDIALOG = 4
        uLED = 1
        uREPEAT = 16
        uSOUND = 8
        uVIBRATE = 2
    End Enum
    ''' <summary>
    ''' Cell 17 of appointment rows is converted through this enum. A value with no member, such as
    ''' 1, still passes, because CType to an enum does not check membership.
    ''' </summary>
    Public Enum Sensitivity
        uNORMAL = 0
        uPRIVATE = 2
    End Enum
    ''' <summary>
    ''' Cell positions of appointment rows. The implicit values start at 0, so SUBJECT is 1,
    ''' REMINDERSET 9, SENSITIVITY 17 and APPLICATION 20, and the appointment writers use these
    ''' numbers as literals.
    ''' </summary>
    Public Enum fldApp
        OID
        [SUBJECT]
        [LOCATION]
        [START]
        [DURATION]
        [eEND]
        [ALLDAYEVENT]
        [ISRECURRING]
        [RECURRENCEPATTERN]
        [REMINDERSET]
        [REMINDERSOUNDFILE]
        [REMINDEROPTIONS]
        [REMINDERMINUTESBEFORESTART]
        [CATEGORIES]
        [MEETINGSTATUS]
        [RECIPIENTS]
        [BUSYSTATUS]
        [SENSITIVITY]
        [BODY]
        [BODYINK]
        [APPLICATION]
    End Enum
    ''' <summary>
    ''' Cell positions of contact rows, 0 to 52. UpdateContact compares its loop index with BIRTHDAY
    ''' (43), ANNIVERSARY (44) and BODYINK (48), so reordering members changes which cells get that
    ''' special handling.
    ''' </summary>
    Public Enum fldCont
        OID
        [FILEAS]
        [TITLE]
        [FIRSTNAME]
        [MIDDLENAME]
        [LASTNAME]
        [SUFFIX]
        [JOBTITLE]
        [DEPARTMENT]
        [COMPANYNAME]
        [BUSINESSTELEPHONENUMBER]
        [BUSINESSFAXNUMBER]
        [BUSINESSADDRESSSTREET]
        [BUSINESSADDRESSCITY]
        [BUSINESSADDRESSSTATE]
        [BUSINESSADDRESSPOSTALCODE]
        [BUSINESSADDRESSCOUNTRY]
        [EMAIL1ADDRESS]
        [MOBILETELEPHONENUMBER]
        [WEBPAGE]
        [OFFICELOCATION]
        [HOMETELEPHONENUMBER]
        [HOMEADDRESSSTREET]
        [HOMEADDRESSCITY]
        [HOMEADDRESSSTATE]
        [HOMEADDRESSPOSTALCODE]
        [HOMEADDRESSCOUNTRY]
        [CATEGORIES]
        [OTHERADDRESSSTREET]
        [OTHERADDRESSCITY]
        [OTHERADDRESSSTATE]
        [OTHERADDRESSPOSTALCODE]
        [OTHERADDRESSCOUNTRY]
        [PAGERNUMBER]
        [CARTELEPHONENUMBER]
        [HOMEFAXNUMBER]
        [BUSINESS2TELEPHONENUMBER]
        [HOME2TELEPHONENUMBER]
        [RADIOTELEPHONENUMBER]
        [EMAIL2ADDRESS]
        [EMAIL3ADDRESS]
        [ASSISTANTNAME]
        [ASSISTANTTELEPHONENUMBER]
        [BIRTHDAY]
        [ANNIVERSARY]
        [SPOUSE]
        [CHILDREN]
        [BODY]
        [BODYINK]
        [YOMIFIRSTNAME]
        [YOMILASTNAME]
        [YOMICOMPANYNAME]
        Application
    End Enum
    ''' <summary>
    ''' Cell positions of task rows, 0 to 18; for example STARTDATE is 5, DUEDATE 6, REMINDERTIME 12
    ''' and BODY 16, matching the literals in the task writers.
    ''' </summary>
    Public Enum fldTask
        OID
        [SUBJECT]
        [IMPORTANCE]
        [COMPLETE]
        [DATECOMPLETE]
        [STARTDATE]
        [DUEDATE]
        [ISRECURRING]
        [RECURRENCEPATTERN]
        [REMINDERSET]
        [REMINDERSOUNDFILE]
        [REMINDEROPTIONS]
        [REMINDERTIME]
        [CATEGORIES]
        [SENSITIVITY]
        [TEAMTASK]
        [BODY]
        [BODYINK]
        [APPLICATION]
    End Enum
    ''' <summary>
    ''' Pattern settings for the Daily overloads. It has the same shape as the other pattern
    ''' structures but exposes properties over private fields, so callers set it the same way.
    ''' </summary>
    Public Structure Daily
        Dim PatternDuration As PatternDuration
        Private _StartTime As Date
        Private _EndTime As Date
        Private _PatternStartDate As Date
        Private _Interval As Integer
        Public Property StartTime() As Date
            Get
                Return _StartTime
            End Get
            Set(ByVal Value As Date)
                _StartTime = Value
            End Set
        End Property
        Public Property EndTime() As Date
            Get
                Return _EndTime
            End Get
            Set(ByVal Value As Date)
                _EndTime = Value
            End Set
        End Property
        Public Property PatternStartDate() As Date
            Get
                Return _PatternStartDate
            End Get
            Set(ByVal Value As Date)
                _PatternStartDate = Value
            End Set
        End Property
        Public Property Interval() As Integer
            Get
                Return _Interval
            End Get
            Set(ByVal Value As Integer)
                _Interval = Value
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Looks up the existing appointment by the Oid in cell 0 and rewrites it from the row, with
    ''' the same cell layout and pattern steps as CreateAppointment(Daily). The row must already
    ''' hold an Oid from LoadItems, LoadOneItem or a create call. An Oid the session cannot resolve
    ''' ends in the Catch, and the method returns False.
    ''' </summary>
    Public Shared Function UpdateAppointment(ByRef drow As DataRow _
    , ByVal NewPatternType As Daily) As Boolean
        Try
            Dim App As Appointment
            App = PO.GetItemFromOid(drow(0), ItemType.olAppointment)
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = App.RecurrencePattern
            Pattern.RecurrenceType = RecurrenceType.uDAILY
            ' The same end-condition priority applies here; a branch that is not taken leaves the
            ' fetched pattern's existing end setting unwritten.
            If NewPatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = NewPatternType.PatternDuration.WithEndDate
            ElseIf NewPatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = NewPatternType.PatternDuration.NeverEnding
            ElseIf NewPatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = NewPatternType.PatternDuration.WithOccurences
            End If
            Pattern.StartTime = NewPatternType.StartTime
            Pattern.EndTime = NewPatternType.EndTime
            Pattern.Interval = NewPatternType.Interval
            If NewPatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = NewPatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = NewPatternType.StartTime
            End If
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ' Clearing ensures the stored item ends with exactly the recipients in cell 15,
                ' with none left from before.
                ReciA.Clear()
                For Each SourceReci In ReciS
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Weekly counterpart of the Daily update; the item is found by cell 0, and DayOfWeekMask is
    ''' written in addition.
    ''' </summary>
    Public Shared Function UpdateAppointment(ByRef drow As DataRow _
    , ByVal NewPatternType As Weekly) As Boolean
        Try
            Dim App As Appointment
            App = PO.GetItemFromOid(drow(0), ItemType.olAppointment)
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = App.RecurrencePattern
            Pattern.RecurrenceType = RecurrenceType.uWEEKLY
            If NewPatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = NewPatternType.PatternDuration.WithEndDate
            ElseIf NewPatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = NewPatternType.PatternDuration.NeverEnding
            ElseIf NewPatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = NewPatternType.PatternDuration.WithOccurences
            End If
            Pattern.StartTime = NewPatternType.StartTime
            Pattern.EndTime = NewPatternType.EndTime
            Pattern.Interval = NewPatternType.Interval
            ' Copied unchanged from the structure, like the other pattern fields.
            Pattern.DayOfWeekMask = NewPatternType.DayOfWeekMask
            If NewPatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = NewPatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = NewPatternType.StartTime
            End If
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ReciA.Clear()
                For Each SourceReci In ReciS
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Monthly counterpart of the Daily update, writing Interval and DayOfMonth on the fetched
    ''' item's pattern.
    ''' </summary>
    Public Shared Function UpdateAppointment(ByRef drow As DataRow _
    , ByVal NewPatternType As Monthly) As Boolean
        Try
            Dim App As Appointment
            App = PO.GetItemFromOid(drow(0), ItemType.olAppointment)
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = App.RecurrencePattern
            Pattern.RecurrenceType = RecurrenceType.uMONTHLY
            If NewPatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = NewPatternType.PatternDuration.WithEndDate
            ElseIf NewPatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = NewPatternType.PatternDuration.NeverEnding
            ElseIf NewPatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = NewPatternType.PatternDuration.WithOccurences
            End If
            Pattern.StartTime = NewPatternType.StartTime
            Pattern.EndTime = NewPatternType.EndTime
            Pattern.Interval = NewPatternType.Interval
            Pattern.DayOfMonth = NewPatternType.DayOfMonth
            If NewPatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = NewPatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = NewPatternType.StartTime
            End If
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ReciA.Clear()
                For Each SourceReci In ReciS
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' MonthlyNth counterpart of the Daily update, writing Interval, Instance and DayOfWeekMask.
    ''' </summary>
    Public Shared Function UpdateAppointment(ByRef drow As DataRow _
    , ByVal NewPatternType As MonthlyNth) As Boolean
        Try
            Dim App As Appointment
            App = PO.GetItemFromOid(drow(0), ItemType.olAppointment)
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = App.RecurrencePattern
            Pattern.RecurrenceType = RecurrenceType.uMONTHLY_NTH
            If NewPatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = NewPatternType.PatternDuration.WithEndDate
            ElseIf NewPatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = NewPatternType.PatternDuration.NeverEnding
            ElseIf NewPatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = NewPatternType.PatternDuration.WithOccurences
            End If
            Pattern.StartTime = NewPatternType.StartTime
            Pattern.EndTime = NewPatternType.EndTime
            Pattern.Interval = NewPatternType.Interval
            ' For example, an Instance of LASTWEEK is written as 5.
            Pattern.Instance = CInt(NewPatternType.Instance)
            Pattern.DayOfWeekMask = NewPatternType.DayOfWeekMask
            If NewPatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = NewPatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = NewPatternType.StartTime
            End If
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ReciA.Clear()
                For Each SourceReci In ReciS
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Yearly counterpart of the Daily update; it writes MonthOfYear and DayOfMonth but no
    ''' Interval.
    ''' </summary>
    Public Shared Function UpdateAppointment(ByRef drow As DataRow _
    , ByVal NewPatternType As Yearly) As Boolean
        Try
            Dim App As Appointment
            App = PO.GetItemFromOid(drow(0), ItemType.olAppointment)
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = App.RecurrencePattern
            Pattern.RecurrenceType = RecurrenceType.uYEARLY
            If NewPatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = NewPatternType.PatternDuration.WithEndDate
            ElseIf NewPatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = NewPatternType.PatternDuration.NeverEnding
            ElseIf NewPatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = NewPatternType.PatternDuration.WithOccurences
            End If
            Pattern.StartTime = NewPatternType.StartTime
            Pattern.EndTime = NewPatternType.EndTime
            Pattern.MonthOfYear = CInt(NewPatternType.MonthOfYear)
            Pattern.DayOfMonth = NewPatternType.DayOfMonth
            If NewPatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = NewPatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = NewPatternType.StartTime
            End If
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ReciA.Clear()
                For Each SourceReci In ReciS
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' YearlyNth counterpart of the Daily update; it writes MonthOfYear, Instance and DayOfWeekMask
    ''' but no Interval.
    ''' </summary>
    Public Shared Function UpdateAppointment(ByRef drow As DataRow _
    , ByVal NewPatternType As YearlyNth) As Boolean
        Try
            Dim App As Appointment
            App = PO.GetItemFromOid(drow(0), ItemType.olAppointment)
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = App.RecurrencePattern
            Pattern.RecurrenceType = RecurrenceType.uYEARLY_NTH
            If NewPatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = NewPatternType.PatternDuration.WithEndDate
            ElseIf NewPatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = NewPatternType.PatternDuration.NeverEnding
            ElseIf NewPatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = NewPatternType.PatternDuration.WithOccurences
            End If
            Pattern.StartTime = NewPatternType.StartTime
            Pattern.EndTime = NewPatternType.EndTime
            Pattern.MonthOfYear = CInt(NewPatternType.MonthOfYear)
            Pattern.Instance = CInt(NewPatternType.Instance)
            Pattern.DayOfWeekMask = NewPatternType.DayOfWeekMask
            If NewPatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = NewPatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = NewPatternType.StartTime
            End If
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ReciA.Clear()
                For Each SourceReci In ReciS
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' With True, the appointment is recreated rather than edited: a new appointment without any
    ''' pattern is built from the row and saved, the old one is deleted, and cell 0 takes the new
    ''' Oid. With False, the row goes to the plain UpdateAppointment overload.
    ''' </summary>
    Public Shared Function UpdateAppointment(ByRef drow As System.Data.DataRow _
    , ByVal DeleteRecurrencePattern As Boolean) As Boolean
        Try
            If DeleteRecurrencePattern = True Then
                Dim App As Appointment
                App = PO.CreateAppointment()
                App.Subject = CStr(drow(1))
                App.Location = CStr(drow(2))
                If drow(6) = False Then
                    App.Start = CDate(drow(3))
                    App.End = CDate(drow(5))
                    App.AllDayEvent = CBool(drow(6))
                Else
                    App.AllDayEvent = CBool(drow(6))
                End If
                If drow(9) = True Then
                    App.ReminderSet = CBool(drow(9))
                    App.ReminderOptions = CInt(drow(11))
                    App.ReminderSoundFile = CStr(drow(10))
                    App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
                Else
                    App.ReminderSet = CBool(drow(9))
                End If
                App.Categories = CStr(drow(13))
                If drow(14) = MeetingStatus.uMEETING Then
                    Dim ReciS As RecipientCollection
                    Dim ReciA As RecipientCollection
                    Dim AddedReci As Recipient
                    Dim SourceReci As Recipient
                    ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                    ReciA = App.Recipients
                    ReciA.Clear()
                    For Each SourceReci In ReciS
                        AddedReci = ReciA.Add(SourceReci.Name)
                        AddedReci.Address = SourceReci.Address
                    Next
                End If
                App.BusyStatus = CType(drow(16), BusyStatus)
                App.Sensitivity = CType(drow(17), Sensitivity)
                App.Save()
                ' The new item is saved before the old one is deleted, and cell 0 still holds the
                ' old Oid at that point. If the delete throws, the new appointment stays saved,
                ' cell 0 keeps the old Oid, and the method returns False.
                PO.GetItemFromOid(drow(0), ItemType.olAppointment).Delete()
                drow(0) = App.Oid
                Return True
            Else : Return UpdateAppointment(drow)
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rewrites an existing appointment's plain fields found by cell 0 and never writes its
    ''' RecurrencePattern. Cell 7 being True only brings up the message box.
    ''' </summary>
    Public Shared Function UpdateAppointment(ByRef drow As System.Data.DataRow) _
    As Boolean
        Try
            Dim App As Appointment
            App = PO.GetItemFromOid(drow(0), ItemType.olAppointment)
            App.Subject = CStr(drow(1))
            App.Location = CStr(drow(2))
            If drow(6) = False Then
                App.Start = CDate(drow(3))
                App.End = CDate(drow(5))
                App.AllDayEvent = CBool(drow(6))
            Else
                App.AllDayEvent = CBool(drow(6))
            End If
            If drow(7) = True Then
                MessageBox.Show("Bitte geben sie einen Wiederholungstyp an!")
            End If
            If drow(9) = True Then
                App.ReminderSet = CBool(drow(9))
                App.ReminderOptions = CInt(drow(11))
                App.ReminderSoundFile = CStr(drow(10))
                App.ReminderMinutesBeforeStart = CType(drow(12), TimeSpan)
            Else
                App.ReminderSet = CBool(drow(9))
            End If
            App.Categories = CStr(drow(13))
            If drow(14) = MeetingStatus.uMEETING Then
                Dim ReciS As RecipientCollection
                Dim ReciA As RecipientCollection
                Dim AddedReci As Recipient
                Dim SourceReci As Recipient
                ReciS = CType(drow(15), PocketOutlook.RecipientCollection)
                ReciA = App.Recipients
                ReciA.Clear()
                For Each SourceReci In ReciS
                    AddedReci = ReciA.Add(SourceReci.Name)
                    AddedReci.Address = SourceReci.Address
                Next
            End If
            App.BusyStatus = CType(drow(16), BusyStatus)
            App.Sensitivity = CType(drow(17), Sensitivity)
            App.Save()
            drow(0) = App.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Fetches the task by cell 0 and applies the CreateTask(Daily) steps, including the rule that
    ''' writes only one of start and due date.
    ''' </summary>
    Public Shared Function UpdateTask(ByRef drow As DataRow _
    , ByVal NewPatternType As Daily) As Boolean
        Try
            Dim Task As Task
            Task = PO.GetItemFromOid(drow(0), ItemType.olTask)
            Task.Subject = CStr(drow(1))
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            If Not drow(5) = "00:00:00" Then
                Task.StartDate = CDate(drow(5))
            ElseIf Not drow(6) = "00:00:00" Then
                Task.DueDate = CDate(drow(6))
            End If
            Dim Pattern As RecurrencePattern
            Pattern = Task.RecurrencePattern
            Pattern.RecurrenceType = PocketOutlook.RecurrenceType.uDAILY
            If NewPatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = NewPatternType.PatternDuration.WithEndDate
            ElseIf NewPatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = NewPatternType.PatternDuration.NeverEnding
            ElseIf NewPatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = NewPatternType.PatternDuration.WithOccurences
            End If
            Pattern.Interval = NewPatternType.Interval
            If NewPatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = NewPatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = NewPatternType.StartTime
            End If
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Weekly task update: both dates are written, and DayOfWeekMask is added to the pattern.
    ''' </summary>
    Public Shared Function UpdateTask(ByRef drow As DataRow _
    , ByVal NewPatternType As Weekly) As Boolean
        Try
            Dim Task As Task
            Task = PO.GetItemFromOid(drow(0), ItemType.olTask)
            Task.Subject = CStr(drow(1))
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            Task.StartDate = CDate(drow(5))
            Task.DueDate = CDate(drow(6))
            Dim Pattern As RecurrencePattern
            Pattern = Task.RecurrencePattern
            Pattern.RecurrenceType = PocketOutlook.RecurrenceType.uWEEKLY
            If NewPatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = NewPatternType.PatternDuration.WithEndDate
            ElseIf NewPatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = NewPatternType.PatternDuration.NeverEnding
            ElseIf NewPatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = NewPatternType.PatternDuration.WithOccurences
            End If
            Pattern.Interval = NewPatternType.Interval
            Pattern.DayOfWeekMask = NewPatternType.DayOfWeekMask
            If NewPatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = NewPatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = NewPatternType.StartTime
            End If
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Monthly task update: the pattern takes Interval and DayOfMonth, and both dates are required.
    ''' </summary>
    Public Shared Function UpdateTask(ByRef drow As DataRow _
    , ByVal NewPatternType As Monthly) As Boolean
        Try
            Dim Task As Task
            Task = PO.GetItemFromOid(drow(0), ItemType.olTask)
            Task.Subject = CStr(drow(1))
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            Task.StartDate = CDate(drow(5))
            Task.DueDate = CDate(drow(6))
            Dim Pattern As RecurrencePattern
            Pattern = Task.RecurrencePattern
            Pattern.RecurrenceType = PocketOutlook.RecurrenceType.uMONTHLY
            If NewPatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = NewPatternType.PatternDuration.WithEndDate
            ElseIf NewPatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = NewPatternType.PatternDuration.NeverEnding
            ElseIf NewPatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = NewPatternType.PatternDuration.WithOccurences
            End If
            Pattern.Interval = NewPatternType.Interval
            Pattern.DayOfMonth = NewPatternType.DayOfMonth
            If NewPatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = NewPatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = NewPatternType.StartTime
            End If
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' MonthlyNth task update: the pattern takes Interval, Instance and DayOfWeekMask.
    ''' </summary>
    Public Shared Function UpdateTask(ByRef drow As DataRow _
    , ByVal NewPatternType As MonthlyNth) As Boolean
        Try
            Dim Task As Task
            Task = PO.GetItemFromOid(drow(0), ItemType.olTask)
            Task.Subject = CStr(drow(1))
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            Task.StartDate = CDate(drow(5))
            Task.DueDate = CDate(drow(6))
            Dim Pattern As RecurrencePattern
            Pattern = Task.RecurrencePattern
            Pattern.RecurrenceType = PocketOutlook.RecurrenceType.uMONTHLY_NTH
            If NewPatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = NewPatternType.PatternDuration.WithEndDate
            ElseIf NewPatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = NewPatternType.PatternDuration.NeverEnding
            ElseIf NewPatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = NewPatternType.PatternDuration.WithOccurences
            End If
            Pattern.Interval = NewPatternType.Interval
            Pattern.Instance = CInt(NewPatternType.Instance)
            Pattern.DayOfWeekMask = NewPatternType.DayOfWeekMask
            If NewPatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = NewPatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = NewPatternType.StartTime
            End If
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Yearly task update: MonthOfYear and DayOfMonth, with no Interval.
    ''' </summary>
    Public Shared Function UpdateTask(ByRef drow As DataRow _
    , ByVal NewPatternType As Yearly) As Boolean
        Try
            Dim Task As Task
            Task = PO.GetItemFromOid(drow(0), ItemType.olTask)
            Task.Subject = CStr(drow(1))
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            Task.StartDate = CDate(drow(5))
            Task.DueDate = CDate(drow(6))
            Dim Pattern As RecurrencePattern
            Pattern = Task.RecurrencePattern
            Pattern.RecurrenceType = PocketOutlook.RecurrenceType.uYEARLY
            If NewPatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = NewPatternType.PatternDuration.WithEndDate
            ElseIf NewPatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = NewPatternType.PatternDuration.NeverEnding
            ElseIf NewPatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = NewPatternType.PatternDuration.WithOccurences
            End If
            Pattern.MonthOfYear = CInt(NewPatternType.MonthOfYear)
            Pattern.DayOfMonth = NewPatternType.DayOfMonth
            If NewPatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = NewPatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = NewPatternType.StartTime
            End If
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' YearlyNth task update: MonthOfYear, Instance and DayOfWeekMask, with no Interval.
    ''' </summary>
    Public Shared Function UpdateTask(ByRef drow As DataRow _
    , ByVal NewPatternType As YearlyNth) As Boolean
        Try
            Dim Task As Task
            Task = PO.GetItemFromOid(drow(0), ItemType.olTask)
            Task.Subject = CStr(drow(1))
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            Task.StartDate = CDate(drow(5))
            Task.DueDate = CDate(drow(6))
            Dim Pattern As RecurrencePattern
            Pattern = Task.RecurrencePattern
            Pattern.RecurrenceType = PocketOutlook.RecurrenceType.uYEARLY_NTH
            If NewPatternType.PatternDuration.WithEndDate <> #12:00:00 AM# Then
                Pattern.PatternEndDate = NewPatternType.PatternDuration.WithEndDate
            ElseIf NewPatternType.PatternDuration.NeverEnding Then
                Pattern.NoEndDate = NewPatternType.PatternDuration.NeverEnding
            ElseIf NewPatternType.PatternDuration.WithOccurences Then
                Pattern.Occurrences = NewPatternType.PatternDuration.WithOccurences
            End If
            Pattern.MonthOfYear = CInt(NewPatternType.MonthOfYear)
            Pattern.Instance = CInt(NewPatternType.Instance)
            Pattern.DayOfWeekMask = NewPatternType.DayOfWeekMask
            If NewPatternType.PatternStartDate <> #12:00:00 AM# Then
                Pattern.PatternStartDate = NewPatternType.PatternStartDate
            Else
                Pattern.PatternStartDate = NewPatternType.StartTime
            End If
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' With True, the task is recreated without a pattern: the new task is saved, the old one is
    ''' deleted by the Oid still in cell 0, and cell 0 then takes the new Oid. With False, the row
    ''' goes to the plain UpdateTask overload.
    ''' </summary>
    Public Shared Function UpdateTask(ByRef drow As System.Data.DataRow _
    , ByVal DeleteRecurrencePattern As Boolean) As Boolean
        Try
            If DeleteRecurrencePattern = True Then
                Dim Task As Task
                Task = PO.CreateTask()
                Task.Subject = CStr(drow(1))
                Task.Importance = CInt(drow(2))
                Task.Complete = CBool(drow(3))
                Task.StartDate = CDate(drow(5))
                Task.DueDate = CDate(drow(6))
                If drow(9) = True Then
                    Task.ReminderSet = CBool(drow(9))
                    Task.ReminderSoundFile = CStr(drow(10))
                    Task.ReminderOptions = CInt(drow(11))
                    Task.ReminderTime = CDate(drow(12))
                Else
                    Task.ReminderSet = CBool(drow(9))
                End If
                Task.Categories = CStr(drow(13))
                Task.Sensitivity = CInt(drow(14))
                Task.TeamTask = CBool(drow(15))
                Task.Body = CStr(drow(16))
                Task.Save()
                ' If this delete throws, the new task is already saved and cell 0 still names the
                ' old one, and the method returns False.
                PO.GetItemFromOid(drow(0), ItemType.olTask).Delete()
                drow(0) = Task.Oid
                Return True
            Else : Return UpdateTask(drow)
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rewrites an existing task's plain fields found by cell 0, requiring both dates, and never
    ''' writes its RecurrencePattern.
    ''' </summary>
    Public Shared Function UpdateTask(ByRef drow As System.Data.DataRow) As Boolean
        Try
            Dim Task As Task
            Task = PO.GetItemFromOid(drow(0), ItemType.olTask)
            Task.Subject = CStr(drow(1))
            Task.Importance = CInt(drow(2))
            Task.Complete = CBool(drow(3))
            Task.StartDate = CDate(drow(5))
            Task.DueDate = CDate(drow(6))
            If drow(9) = True Then
                Task.ReminderSet = CBool(drow(9))
                Task.ReminderSoundFile = CStr(drow(10))
                Task.ReminderOptions = CInt(drow(11))
                Task.ReminderTime = CDate(drow(12))
            Else
                Task.ReminderSet = CBool(drow(9))
            End If
            Task.Categories = CStr(drow(13))
            Task.Sensitivity = CInt(drow(14))
            Task.TeamTask = CBool(drow(15))
            Task.Body = CStr(drow(16))
            Task.Save()
            drow(0) = Task.Oid
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes a contact row back onto the stored contact found by the Oid in cell 0, setting
    ''' properties by position through reflection. DBNull cells are skipped. Birthday, anniversary
    ''' and ink get extra checks, so empty values do not overwrite the stored ones. Returns False
    ''' when any step throws.
    ''' </summary>
    Public Function UpdateContact(ByRef drow As DataRow) As Boolean
        Try
            Dim CON As Contact
            CON = PO.GetItemFromOid(drow(0), ItemType.olContact)
            Dim PropertyArray() As PropertyInfo
            PropertyArray = CON.GetType.GetProperties
            Dim i As Integer
            ' If the Contact type has as many properties as fldCont has members (53), i runs from
            ' 1 to 51, so positions 0 and 52 are never written.
            For i = 1 To PropertyArray.GetLength(0) - 2
                If Not TypeOf drow(i) Is DBNull Then
                    ' These two cells are written back only when they hold a real date.
                    If i = fldCont.BIRTHDAY Or i = fldCont.ANNIVERSARY Then
                        ' The text is the lowest Date written day first; a cell equal to it counts
                        ' as no date and is not written.
                        If Not drow(i) = "01.01.0001 00:00:00" Then
                            PropertyArray(i).SetValue(CON, drow(i), Nothing)
                        End If
                    ElseIf i = fldCont.BODYINK Then
                        ' An empty ink byte array is skipped. A cell that is not a byte array
                        ' makes CType throw, and the method returns False.
                        If Not CType(drow(i), Byte()).Length = 0 Then
                            PropertyArray(i).SetValue(CON, drow(i), Nothing)
                        End If
                    Else : PropertyArray(i).SetValue(CON, drow(i), Nothing)
                    End If
                End If
            Next
            ' Cell 0 is not rewritten here, because the existing Oid was what located the contact.
            CON.Save()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the item with the given Oid, without a Try, so a missing item or a library error
    ''' reaches the caller as an exception. It returns True after any of the three deletions and
    ''' returns False, the Boolean default, only for a type value outside the three cases.
    ''' </summary>
    Public Function DeleteItem(ByVal type As Type, ByVal OID As Integer) As Boolean
        Select Case type
            Case clsPOOMFunctions.Type.CONTACT
                PO.GetItemFromOid(OID, ItemType.olContact).Delete()
                Return True
            Case clsPOOMFunctions.Type.APPOINTMENT
                PO.GetItemFromOid(OID, ItemType.olAppointment).Delete()
                Return True
            Case clsPOOMFunctions.Type.TASK
                PO.GetItemFromOid(OID, ItemType.olTask).Delete()
                Return True
        End Select
    End Function
    ''' <summary>
    ''' Returns a table in GenerateTable's schema. With allitems True it holds every item in the
    ''' matching folder and ignores OIDs; otherwise it holds the items whose Oids are given as
    ''' strings. There is no Try, so a failing getter, a non-numeric Oid string or an unknown Oid
    ''' reaches the caller as an exception.
    ''' </summary>
    Public Function LoadItems(ByVal type As Type, ByVal allitems As Boolean, ByVal _
    ParamArray OIDs() As String) As DataTable
        Dim TempTable As DataTable = Me.GenerateTable(type)
        Dim ItemCollection As OutlookItemCollection
        If allitems = True Then
            Select Case type
                Case clsPOOMFunctions.Type.CONTACT
                    Dim CON As Contact
                    ' The created contact only supplies its type; the For Each then reuses the
                    ' variable for each item in the Contacts folder.
                    CON = PO.CreateContact()
                    ItemCollection = PO.Contacts.Items
                    Dim PropertyList() As System.Reflection.PropertyInfo
                    PropertyList = CON.GetType.GetProperties
                    Dim i As Integer
                    Dim TempRow As DataRow
                    For Each CON In ItemCollection
                        TempRow = TempTable.NewRow
                        For i = 0 To PropertyList.GetLength(0) - 1
                            ' Cell i gets property i, which matches GenerateTable's column order
                            ' taken from GetProperties on the same type.
                            TempRow(i) = PropertyList(i).GetValue(CON, Nothing)
                        Next
                        TempTable.Rows.Add(TempRow)
                    Next
                    Return TempTable
                Case clsPOOMFunctions.Type.APPOINTMENT
                    Dim APP As Appointment
                    APP = PO.CreateAppointment()
                    ' Appointments come from the Calendar folder, read the same way as contacts.
                    ItemCollection = PO.Calendar.Items
                    Dim PropertyList() As System.Reflection.PropertyInfo
                    PropertyList = APP.GetType.GetProperties
                    Dim i As Integer
                    Dim TempRow As DataRow
                    For Each APP In ItemCollection
                        TempRow = TempTable.NewRow
                        For i = 0 To PropertyList.GetLength(0) - 1
                            TempRow(i) = PropertyList(i).GetValue(APP, Nothing)
                        Next
                        TempTable.Rows.Add(TempRow)
                    Next
                    Return TempTable
                Case clsPOOMFunctions.Type.TASK
                    Dim TASK As Task
                    TASK = PO.CreateTask()
                    ' Tasks come from the Tasks folder, read the same way as contacts.
                    ItemCollection = PO.Tasks.Items
                    Dim PropertyList() As System.Reflection.PropertyInfo
                    PropertyList = TASK.GetType.GetProperties
                    Dim i As Integer
                    Dim TempRow As DataRow
                    For Each TASK In ItemCollection
                        TempRow = TempTable.NewRow
                        For i = 0 To PropertyList.GetLength(0) - 1
                            TempRow(i) = PropertyList(i).GetValue(TASK, Nothing)
                        Next
                        TempTable.Rows.Add(TempRow)
                    Next
                    Return TempTable
            End Select
        Else
            ' With allitems False, rows follow OIDs in the order given. An empty array returns an
            ' empty table, and a repeated Oid produces a repeated row.
            Select Case type
                Case clsPOOMFunctions.Type.CONTACT
                    Dim CON As Contact
                    CON = PO.CreateContact()
                    Dim PropertyList() As System.Reflection.PropertyInfo
                    PropertyList = CON.GetType.GetProperties
                    Dim TempRow As DataRow
                    Dim i As Integer
                    Dim ii As Integer
                    For i = 0 To OIDs.GetLength(0) - 1
                        TempRow = TempTable.NewRow
                        ' CInt("42") gives 42; text that is not numeric throws and ends the load.
                        CON = PO.GetItemFromOid(CInt(OIDs(i)), ItemType.olContact)
                        For ii = 0 To PropertyList.GetLength(0) - 1
                            TempRow(ii) = PropertyList(ii).GetValue(CON, Nothing)
                        Next
                        TempTable.Rows.Add(TempRow)
                    Next
                    Return TempTable
                Case clsPOOMFunctions.Type.APPOINTMENT
                    Dim APP As Appointment
                    APP = PO.CreateAppointment()
                    Dim PropertyList() As System.Reflection.PropertyInfo
                    PropertyList = APP.GetType.GetProperties
                    Dim TempRow As DataRow
                    Dim i As Integer
                    Dim ii As Integer
                    For i = 0 To OIDs.GetLength(0) - 1
                        TempRow = TempTable.NewRow
                        ' The placeholder appointment from CreateAppointment is replaced here by
                        ' the stored item for this Oid.
                        APP = PO.GetItemFromOid(CInt(OIDs(i)), ItemType.olAppointment)
                        For ii = 0 To PropertyList.GetLength(0) - 1
                            TempRow(ii) = PropertyList(ii).GetValue(APP, Nothing)
                        Next
                        TempTable.Rows.Add(TempRow)
                    Next
                    Return TempTable
                Case clsPOOMFunctions.Type.TASK
                    Dim TASK As Task
                    TASK = PO.CreateTask()
                    Dim PropertyList() As System.Reflection.PropertyInfo
                    PropertyList = TASK.GetType.GetProperties
                    Dim TempRow As DataRow
                    Dim i As Integer
                    Dim ii As Integer
                    For i = 0 To OIDs.GetLength(0) - 1
                        TempRow = TempTable.NewRow
                        ' The placeholder task from CreateTask is replaced here by the stored item
                        ' for this Oid.
                        TASK = PO.GetItemFromOid(CInt(OIDs(i)), ItemType.olTask)
                        For ii = 0 To PropertyList.GetLength(0) - 1
                            TempRow(ii) = PropertyList(ii).GetValue(TASK, Nothing)
                        Next
                        TempTable.Rows.Add(TempRow)
                    Next
                    Return TempTable
            End Select
        End If
    End Function
    ''' <summary>
    ''' Fills one detached row from GenerateDatarow with the properties of the item that has the
    ''' given Oid. The row is in no table's Rows, so a caller needs ImportRow or a copy to put it
    ''' into a table. Returns Nothing for a type value outside the three cases, and exceptions reach
    ''' the caller.
    ''' </summary>
    Public Function LoadOneItem(ByVal [type] As Type, ByVal OID As Integer) _
    As DataRow
        Dim TempRow As DataRow = Me.GenerateDatarow(type)
        Select Case type
            Case clsPOOMFunctions.Type.CONTACT
                Dim CON As Contact
                CON = PO.CreateContact()
                Dim PropertyList() As System.Reflection.PropertyInfo
                PropertyList = CON.GetType.GetProperties
                Dim i As Integer
                ' The earlier CreateContact only supplied the type for GetProperties; the variable
                ' now holds the stored contact whose values are read.
                CON = PO.GetItemFromOid(OID, ItemType.olContact)
                For i = 0 To PropertyList.GetLength(0) - 1
                    TempRow(i) = PropertyList(i).GetValue(CON, Nothing)
                Next
                Return TempRow
            Case clsPOOMFunctions.Type.APPOINTMENT
                Dim APP As Appointment
                APP = PO.CreateAppointment()
                Dim PropertyList() As System.Reflection.PropertyInfo
                PropertyList = APP.GetType.GetProperties
                Dim i As Integer
                ' Values come from the stored appointment, in the same order as the row's columns.
                APP = PO.GetItemFromOid(OID, ItemType.olAppointment)
                For i = 0 To PropertyList.GetLength(0) - 1
                    TempRow(i) = PropertyList(i).GetValue(APP, Nothing)
                Next
                Return TempRow
            Case clsPOOMFunctions.Type.TASK
                Dim TASK As Task
                TASK = PO.CreateTask()
                Dim PropertyList() As System.Reflection.PropertyInfo
                PropertyList = TASK.GetType.GetProperties
                Dim i As Integer
                ' Values come from the stored task, in the same order as the row's columns.
                TASK = PO.GetItemFromOid(OID, ItemType.olTask)
                For i = 0 To PropertyList.GetLength(0) - 1
                    TempRow(i) = PropertyList(i).GetValue(TASK, Nothing)
                Next
                Return TempRow
        End Select
    End Function
    Public Sub Dispose()
        ' Because PO is Shared, calling this on any instance ends the session that every other
        ' instance and every Shared method is using at that moment.
        PO.Dispose()
        PO = New OutlookApplication
        MyBase.Finalize()
    End Sub
End Class
