''' <summary>
''' Pocket Outlook jobs P1 to P11 through clsPOOMFunctions. PO is Shared, so each test finds its
''' items by their Oids and none counts what others left in the store.
''' </summary>
Public Class POOMTests
    Private ReadOnly Poom As New clsPOOMFunctions
    ''' <summary>
    ''' Every date in these tests is derived from this start. A saved date can therefore be compared
    ''' exactly with Start plus some hours or days.
    ''' </summary>
    Private Shared ReadOnly Start As Date = #1/4/2027 9:00:00 AM#

    ''' <summary>
    ''' Fills every cell the appointment conversion reads, ISRECURRING included. The saved item
    ''' takes its recurrence from whether a pattern is passed, not from that cell.
    ''' </summary>
    Private Function AppointmentRow(ByVal subject As String) As DataRow
        Dim row = Poom.GenerateDatarow(clsPOOMFunctions.Type.APPOINTMENT)
        row(fldApp.SUBJECT) = subject
        row(fldApp.LOCATION) = "Room 1"
        row(fldApp.START) = Start
        row(fldApp.eEND) = Start.AddHours(1)
        row(fldApp.ALLDAYEVENT) = False
        row(fldApp.ISRECURRING) = False
        row(fldApp.REMINDERSET) = False
        row(fldApp.CATEGORIES) = "Work"
        row(fldApp.MEETINGSTATUS) = MeetingStatus.uNONMEETING
        row(fldApp.BUSYSTATUS) = BusyStatus.uBUSY
        row(fldApp.SENSITIVITY) = Sensitivity.uNORMAL
        Return row
    End Function

    ''' <summary>
    ''' The due date falls four days after the start, and the sensitivity is private, unlike the
    ''' appointments.
    ''' </summary>
    Private Function TaskRow(ByVal subject As String) As DataRow
        Dim row = Poom.GenerateDatarow(clsPOOMFunctions.Type.TASK)
        row(fldTask.SUBJECT) = subject
        row(fldTask.IMPORTANCE) = Importance.uHIGH
        row(fldTask.COMPLETE) = False
        row(fldTask.STARTDATE) = Start
        row(fldTask.DUEDATE) = Start.AddDays(4)
        row(fldTask.REMINDERSET) = False
        row(fldTask.CATEGORIES) = "Work"
        row(fldTask.SENSITIVITY) = Sensitivity.uPRIVATE
        row(fldTask.TEAMTASK) = False
        row(fldTask.BODY) = "Notes"
        Return row
    End Function

    ''' <summary>
    ''' Only three cells are set. CreateItem still succeeds, and the text cells left unset load back
    ''' as "".
    ''' </summary>
    Private Function ContactRow(ByVal lastName As String) As DataRow
        Dim row = Poom.GenerateDatarow(clsPOOMFunctions.Type.CONTACT)
        row(fldCont.LASTNAME) = lastName
        row(fldCont.BIRTHDAY) = #5/17/1980#
        row(fldCont.BODYINK) = New Byte() {1, 2}
        Return row
    End Function

    ''' <summary>The stored pattern of a created appointment or task (cell 8 in both).</summary>
    Private Function PatternOf(ByVal type As clsPOOMFunctions.Type, ByVal row As DataRow) As RecurrencePattern
        ' Cell 0 holds the Oid in every kind's table, as the tests that read or write row(0) rely
        ' on.
        Return Poom.LoadOneItem(type, row(0))(fldApp.RECURRENCEPATTERN)
    End Function

    Private Function Invited(ByVal row As DataRow) As String
        Dim names As String = ""
        For Each recipient As Recipient In CType(row(fldApp.RECIPIENTS), RecipientCollection)
            ' Name and address go into one string per recipient, so a single comparison checks
            ' both fields and their order.
            names &= recipient.Name & " <" & recipient.Address & ">;"
        Next
        Return names
    End Function

    <Fact>
    Public Sub GenerateTableHasAColumnForEachFieldInItsPosition()
        Dim contacts = Poom.GenerateTable(clsPOOMFunctions.Type.CONTACT)
        Assert.Equal("Contacts", contacts.TableName)
        For Each field As fldCont In [Enum].GetValues(GetType(fldCont))
            ' Each column is named after its enum member, ignoring case, and sits at that member's
            ' position. This is what lets a cell be reached by the enum value.
            Assert.Equal(field.ToString(), contacts.Columns(field).ColumnName, ignoreCase:=True)
        Next
        Assert.Equal(GetType(Date), contacts.Columns(fldCont.BIRTHDAY).DataType)
        Dim tasks = Poom.GenerateTable(clsPOOMFunctions.Type.TASK)
        For Each field As fldTask In [Enum].GetValues(GetType(fldTask))
            Assert.Equal(field.ToString(), tasks.Columns(field).ColumnName, ignoreCase:=True)
        Next
        Dim row = Poom.GenerateDatarow(clsPOOMFunctions.Type.APPOINTMENT)
        ' An appointment row has 21 cells, one per fldApp member.
        Assert.Equal(21, row.Table.Columns.Count)
        ' The column name has mixed case, unlike the enum member, which is why the loops above
        ' compare ignoring case.
        Assert.Equal("ReminderMinutesBeforeStart", row.Table.Columns(fldApp.REMINDERMINUTESBEFORESTART).ColumnName)
        ' The row is not in its table's Rows until a caller adds it.
        Assert.Equal(DataRowState.Detached, row.RowState)
    End Sub

    <Fact>
    Public Sub CreateItemSavesAContactAndWritesItsOid()
        Dim row = ContactRow("Berger")
        Assert.True(Poom.CreateItem(row))
        ' CreateItem writes the Oid the store gave into the row, so the same row can be loaded and
        ' updated straight away.
        Assert.True(row(fldCont.OID) > 0)
        Dim saved = Poom.LoadOneItem(clsPOOMFunctions.Type.CONTACT, row(fldCont.OID))
        Assert.Equal("Berger", saved(fldCont.LASTNAME))
        Assert.Equal(#5/17/1980#, saved(fldCont.BIRTHDAY))
        Assert.Equal("", saved(fldCont.FIRSTNAME))
    End Sub

    <Fact>
    Public Sub UpdateContactWritesTheRowButNotUnsetDatesOrEmptyInk()
        Dim row = ContactRow("Berger")
        Poom.CreateItem(row)
        Dim loaded = Poom.LoadOneItem(clsPOOMFunctions.Type.CONTACT, row(fldCont.OID))
        loaded(fldCont.LASTNAME) = "Keller"
        ' Date.MinValue counts as unset and is not written, so the stored birthday stays. The
        ' anniversary, set to a real date, is written.
        loaded(fldCont.BIRTHDAY) = Date.MinValue
        loaded(fldCont.ANNIVERSARY) = #6/1/2005#
        ' An empty ink array likewise leaves the stored ink as it was, two bytes long.
        loaded(fldCont.BODYINK) = New Byte() {}
        Assert.True(Poom.UpdateContact(loaded))
        Dim saved = Poom.LoadOneItem(clsPOOMFunctions.Type.CONTACT, row(fldCont.OID))
        Assert.Equal("Keller", saved(fldCont.LASTNAME))
        Assert.Equal(#5/17/1980#, saved(fldCont.BIRTHDAY))
        Assert.Equal(#6/1/2005#, saved(fldCont.ANNIVERSARY))
        Assert.Equal(New Byte() {1, 2}, saved(fldCont.BODYINK))
    End Sub

    <Fact>
    Public Sub CreateAppointmentWithPatternReminderAndRecipients()
        Dim row = AppointmentRow("Jour fixe")
        ' With REMINDERSET True, the sound file, options and lead time are filled too. The
        ' reminder test below shows that leaving them DBNull with REMINDERSET True makes an update
        ' give False.
        row(fldApp.REMINDERSET) = True
        row(fldApp.REMINDERSOUNDFILE) = "alarm.wav"
        row(fldApp.REMINDEROPTIONS) = ReminderOptions.uSOUND
        row(fldApp.REMINDERMINUTESBEFORESTART) = TimeSpan.FromMinutes(15)
        ' Marking it a meeting makes the recipients below be copied.
        ' RecipientsAreCopiedOnlyForMeetings shows that a non-meeting drops them.
        row(fldApp.MEETINGSTATUS) = MeetingStatus.uMEETING
        Dim recipients As New RecipientCollection
        recipients.Add("Anna").Address = "anna@example.org"
        row(fldApp.RECIPIENTS) = recipients
        Dim weekly As New Weekly With {.Interval = 2, .DayOfWeekMask = DaysOfWeek.Monday, .StartTime = Start}
        weekly.PatternDuration.WithOccurences = 10
        Assert.True(clsPOOMFunctions.CreateAppointment(row, weekly))
        Dim saved = Poom.LoadOneItem(clsPOOMFunctions.Type.APPOINTMENT, row(fldApp.OID))
        Assert.Equal("Jour fixe", saved(fldApp.SUBJECT))
        ' DURATION is End minus Start, one hour here.
        Assert.Equal(TimeSpan.FromHours(1), saved(fldApp.DURATION))
        Assert.True(saved(fldApp.ISRECURRING))
        ' The ten occurrences come from WithOccurences, as neither an end date nor NeverEnding is
        ' set.
        Assert.Equal(10, saved(fldApp.RECURRENCEPATTERN).Occurrences)
        Assert.Equal(TimeSpan.FromMinutes(15), saved(fldApp.REMINDERMINUTESBEFORESTART))
        Assert.Equal(CInt(ReminderOptions.uSOUND), saved(fldApp.REMINDEROPTIONS))
        ' MEETINGSTATUS loads as 1 because the saved appointment has a recipient.
        Assert.Equal(1, saved(fldApp.MEETINGSTATUS))
        Assert.Equal("Anna <anna@example.org>;", Invited(saved))
        Dim plain = AppointmentRow("Lunch")
        ' Without a pattern the appointment is saved as not recurring.
        Assert.True(clsPOOMFunctions.CreateAppointment(plain))
        Assert.False(Poom.LoadOneItem(clsPOOMFunctions.Type.APPOINTMENT, plain(fldApp.OID))(fldApp.ISRECURRING))
    End Sub

    <Fact>
    Public Sub UpdateAppointmentChangesKeepsOrRemovesThePattern()
        Dim row = AppointmentRow("Review")
        clsPOOMFunctions.CreateAppointment(row, New Daily With {.Interval = 1, .StartTime = Start})
        row(fldApp.SUBJECT) = "Monthly review"
        ' Passing a pattern replaces the stored daily pattern with a monthly one on the fourth.
        Assert.True(clsPOOMFunctions.UpdateAppointment(row, New Monthly With {.Interval = 1, .DayOfMonth = 4}))
        Assert.Equal(RecurrenceType.uMONTHLY, PatternOf(clsPOOMFunctions.Type.APPOINTMENT, row).RecurrenceType)
        row(fldApp.LOCATION) = "Room 2"
        ' Without a pattern the update keeps the stored pattern, as the DayOfMonth check below
        ' shows.
        Assert.True(clsPOOMFunctions.UpdateAppointment(row))
        Dim saved = Poom.LoadOneItem(clsPOOMFunctions.Type.APPOINTMENT, row(fldApp.OID))
        Assert.Equal("Room 2", saved(fldApp.LOCATION))
        Assert.Equal(4, saved(fldApp.RECURRENCEPATTERN).DayOfMonth)
        ' The Oid is read first, because UpdateAppointment with True writes a new Oid into the
        ' row.
        Dim oldOid As Integer = row(fldApp.OID)
        ' True drops the pattern by saving the appointment as a new item. The row gets a new Oid,
        ' the new item does not recur, and the old Oid no longer loads.
        Assert.True(clsPOOMFunctions.UpdateAppointment(row, True))
        Assert.NotEqual(oldOid, row(fldApp.OID))
        Assert.False(Poom.LoadOneItem(clsPOOMFunctions.Type.APPOINTMENT, row(fldApp.OID))(fldApp.ISRECURRING))
        Assert.ThrowsAny(Of Exception)(Function() Poom.LoadOneItem(clsPOOMFunctions.Type.APPOINTMENT, oldOid))
    End Sub

    <Fact>
    Public Sub CreateTaskWithAndWithoutPattern()
        Dim row = TaskRow("Report")
        row(fldTask.REMINDERSET) = True
        row(fldTask.REMINDERSOUNDFILE) = "alarm.wav"
        row(fldTask.REMINDEROPTIONS) = ReminderOptions.uDIALOG
        ' The reminder time, three days after the start, is stored as given.
        row(fldTask.REMINDERTIME) = Start.AddDays(3)
        Dim weekly As New Weekly With {.Interval = 1, .DayOfWeekMask = DaysOfWeek.Friday, .StartTime = Start}
        ' NeverEnding with no end date saves the pattern with NoEndDate set.
        weekly.PatternDuration.NeverEnding = True
        Assert.True(clsPOOMFunctions.CreateTask(row, weekly))
        Dim saved = Poom.LoadOneItem(clsPOOMFunctions.Type.TASK, row(fldTask.OID))
        Assert.Equal("Report", saved(fldTask.SUBJECT))
        Assert.Equal(Start.AddDays(4), saved(fldTask.DUEDATE))
        Assert.Equal(Start.AddDays(3), saved(fldTask.REMINDERTIME))
        Assert.True(saved(fldTask.ISRECURRING))
        Assert.True(saved(fldTask.RECURRENCEPATTERN).NoEndDate)
        Dim plain = TaskRow("Call")
        Assert.True(clsPOOMFunctions.CreateTask(plain))
        Assert.False(Poom.LoadOneItem(clsPOOMFunctions.Type.TASK, plain(fldTask.OID))(fldTask.ISRECURRING))
    End Sub

    <Fact>
    Public Sub UpdateTaskChangesKeepsOrRemovesThePattern()
        Dim row = TaskRow("Backup")
        clsPOOMFunctions.CreateTask(row, New Monthly With {.Interval = 1, .DayOfMonth = 1})
        ' The yearly pattern replaces the monthly one, and MARCH is stored as month 3.
        Assert.True(clsPOOMFunctions.UpdateTask(row, New Yearly With {.DayOfMonth = 4, .MonthOfYear = MonthList.MARCH}))
        Assert.Equal(RecurrenceType.uYEARLY, PatternOf(clsPOOMFunctions.Type.TASK, row).RecurrenceType)
        row(fldTask.COMPLETE) = True
        ' Without a pattern only the row's cells change, and the yearly pattern stays.
        Assert.True(clsPOOMFunctions.UpdateTask(row))
        Dim saved = Poom.LoadOneItem(clsPOOMFunctions.Type.TASK, row(fldTask.OID))
        Assert.True(saved(fldTask.COMPLETE))
        Assert.Equal(3, saved(fldTask.RECURRENCEPATTERN).MonthOfYear)
        Dim oldOid As Integer = row(fldTask.OID)
        ' As with appointments, True saves the task anew without a pattern, and the old Oid stops
        ' loading.
        Assert.True(clsPOOMFunctions.UpdateTask(row, True))
        Assert.False(Poom.LoadOneItem(clsPOOMFunctions.Type.TASK, row(fldTask.OID))(fldTask.ISRECURRING))
        Assert.ThrowsAny(Of Exception)(Function() Poom.LoadOneItem(clsPOOMFunctions.Type.TASK, oldOid))
    End Sub

    <Fact>
    Public Sub DeleteItemRemovesTheItem()
        Dim row = TaskRow("Old")
        clsPOOMFunctions.CreateTask(row)
        Assert.True(Poom.DeleteItem(clsPOOMFunctions.Type.TASK, row(fldTask.OID)))
        ' Loading a deleted Oid throws instead of returning an empty row.
        Assert.ThrowsAny(Of Exception)(Function() Poom.LoadOneItem(clsPOOMFunctions.Type.TASK, row(fldTask.OID)))
    End Sub

    <Fact>
    Public Sub LoadItemsGivesAllItemsOfAKindInOrderOrThoseWhoseOidsAreGiven()
        Dim first = ContactRow("First")
        Dim second = ContactRow("Second")
        Poom.CreateItem(first)
        Poom.CreateItem(second)
        ' Other tests leave contacts in the store, so only the relative order of the two saved
        ' here is checked. With True, LoadItems lists them in the order they were saved.
        Dim names = Poom.LoadItems(clsPOOMFunctions.Type.CONTACT, True).Rows.Cast(Of DataRow).Select(Function(r) r(fldCont.LASTNAME)).ToList()
        Assert.True(names.IndexOf("First") < names.IndexOf("Second"))
        ' With False only the Oids given as strings are loaded. The rows come in the order of the
        ' arguments, not the order of saving.
        Dim chosen = Poom.LoadItems(clsPOOMFunctions.Type.CONTACT, False, CStr(second(0)), CStr(first(0)))
        Assert.Equal({"Second", "First"}, chosen.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(fldCont.LASTNAME))))
        Dim appointment = AppointmentRow("Listed")
        clsPOOMFunctions.CreateAppointment(appointment)
        ' The appointment is looked for by Oid only, since other appointments are listed as well.
        Assert.Contains(Poom.LoadItems(clsPOOMFunctions.Type.APPOINTMENT, True).Rows.Cast(Of DataRow), Function(r) r(0) = appointment(0))
    End Sub

    <Fact>
    Public Sub LoadOneItemFillsARowOfTheKindsTable()
        Dim row = AppointmentRow("Dentist")
        clsPOOMFunctions.CreateAppointment(row)
        Dim saved = Poom.LoadOneItem(clsPOOMFunctions.Type.APPOINTMENT, row(fldApp.OID))
        Assert.Equal(row(fldApp.OID), saved(fldApp.OID))
        Assert.Equal("Dentist", saved(fldApp.SUBJECT))
        Assert.Equal(Start, saved(fldApp.START))
        Assert.Same(clsPOOMFunctions.PO, saved(fldApp.APPLICATION))
    End Sub

    <Fact>
    Public Sub DisposeLetsPocketOutlookGo()
        Dim sharedApplication = clsPOOMFunctions.PO
        ' A fresh OutlookApplication takes the place of the one in PO for this test, and the old
        ' one is put back in Finally. Dispose therefore empties only the fresh store, and the
        ' other tests keep their items.
        clsPOOMFunctions.PO = New OutlookApplication
        Try
            Poom.CreateItem(ContactRow("Gone"))
            Poom.Dispose()
            ' After Dispose, LoadItems on the disposed object gives an empty table rather than
            ' throwing.
            Assert.Equal(0, Poom.LoadItems(clsPOOMFunctions.Type.CONTACT, True).Rows.Count)
            ' A new clsPOOMFunctions can still save items after another one has been disposed.
            Assert.True(New clsPOOMFunctions().CreateItem(ContactRow("Later")))
        Finally
            clsPOOMFunctions.PO = sharedApplication
        End Try
    End Sub

    <Fact>
    Public Sub EachAppointmentPatternKindStoresItsOwnSettings()
        Dim p As RecurrencePattern
        Dim row = AppointmentRow("Daily")
        clsPOOMFunctions.CreateAppointment(row, New Daily With {.Interval = 3, .StartTime = Start, .EndTime = Start.AddHours(1)})
        p = PatternOf(clsPOOMFunctions.Type.APPOINTMENT, row)
        ' A Daily given only StartTime also gets it as PatternStartDate. The appointment keeps
        ' StartTime and EndTime as given.
        Assert.Equal({RecurrenceType.uDAILY, 3, Start, Start.AddHours(1), Start}, {p.RecurrenceType, p.Interval, p.StartTime, p.EndTime, p.PatternStartDate})
        row = AppointmentRow("Weekly")
        ' A Weekly given a PatternStartDate keeps it, here one day after the start.
        clsPOOMFunctions.CreateAppointment(row, New Weekly With {.Interval = 2, .DayOfWeekMask = DaysOfWeek.Tuesday, .PatternStartDate = Start.AddDays(1)})
        p = PatternOf(clsPOOMFunctions.Type.APPOINTMENT, row)
        Assert.Equal({RecurrenceType.uWEEKLY, 2, DaysOfWeek.Tuesday, Start.AddDays(1)}, {p.RecurrenceType, p.Interval, p.DayOfWeekMask, p.PatternStartDate})
        row = AppointmentRow("Monthly")
        clsPOOMFunctions.CreateAppointment(row, New Monthly With {.Interval = 1, .DayOfMonth = 15})
        p = PatternOf(clsPOOMFunctions.Type.APPOINTMENT, row)
        Assert.Equal({RecurrenceType.uMONTHLY, 1, 15}, {p.RecurrenceType, p.Interval, p.DayOfMonth})
        row = AppointmentRow("MonthlyNth")
        ' THIRDWEEK is stored as Instance 3.
        clsPOOMFunctions.CreateAppointment(row, New MonthlyNth With {.Interval = 1, .Instance = InstanceWeek.THIRDWEEK, .DayOfWeekMask = DaysOfWeek.Tuesday})
        p = PatternOf(clsPOOMFunctions.Type.APPOINTMENT, row)
        Assert.Equal({RecurrenceType.uMONTHLY_NTH, 1, 3, DaysOfWeek.Tuesday}, {p.RecurrenceType, p.Interval, p.Instance, p.DayOfWeekMask})
        row = AppointmentRow("Yearly")
        clsPOOMFunctions.CreateAppointment(row, New Yearly With {.DayOfMonth = 24, .MonthOfYear = MonthList.DECEMBER})
        p = PatternOf(clsPOOMFunctions.Type.APPOINTMENT, row)
        ' Yearly sets no interval, so Interval stays 0, and DECEMBER is stored as month 12.
        Assert.Equal({RecurrenceType.uYEARLY, 24, 12, 0}, {p.RecurrenceType, p.DayOfMonth, p.MonthOfYear, p.Interval})
        row = AppointmentRow("YearlyNth")
        ' LASTWEEK is stored as Instance 5, and MARCH as month 3.
        clsPOOMFunctions.CreateAppointment(row, New YearlyNth With {.Instance = InstanceWeek.LASTWEEK, .DayOfWeekMask = DaysOfWeek.Sunday, .MonthOfYear = MonthList.MARCH})
        p = PatternOf(clsPOOMFunctions.Type.APPOINTMENT, row)
        Assert.Equal({RecurrenceType.uYEARLY_NTH, 5, DaysOfWeek.Sunday, 3}, {p.RecurrenceType, p.Instance, p.DayOfWeekMask, p.MonthOfYear})
    End Sub

    <Fact>
    Public Sub EachTaskPatternKindStoresItsOwnSettings()
        Dim p As RecurrencePattern
        Dim row = TaskRow("Daily")
        clsPOOMFunctions.CreateTask(row, New Daily With {.Interval = 3, .StartTime = Start, .EndTime = Start.AddHours(1)})
        p = PatternOf(clsPOOMFunctions.Type.TASK, row)
        ' For a task, StartTime stays Date.MinValue although the Daily had one. PatternStartDate
        ' is Start, which is both the task's start date and the Daily's StartTime.
        Assert.Equal({RecurrenceType.uDAILY, 3, Date.MinValue, Start}, {p.RecurrenceType, p.Interval, p.StartTime, p.PatternStartDate})
        row = TaskRow("Weekly")
        clsPOOMFunctions.CreateTask(row, New Weekly With {.Interval = 2, .DayOfWeekMask = DaysOfWeek.Tuesday})
        p = PatternOf(clsPOOMFunctions.Type.TASK, row)
        Assert.Equal({RecurrenceType.uWEEKLY, 2, DaysOfWeek.Tuesday}, {p.RecurrenceType, p.Interval, p.DayOfWeekMask})
        row = TaskRow("Monthly")
        clsPOOMFunctions.CreateTask(row, New Monthly With {.Interval = 1, .DayOfMonth = 15})
        p = PatternOf(clsPOOMFunctions.Type.TASK, row)
        Assert.Equal({RecurrenceType.uMONTHLY, 1, 15}, {p.RecurrenceType, p.Interval, p.DayOfMonth})
        row = TaskRow("MonthlyNth")
        clsPOOMFunctions.CreateTask(row, New MonthlyNth With {.Interval = 1, .Instance = InstanceWeek.SECONDWEEK, .DayOfWeekMask = DaysOfWeek.Monday})
        p = PatternOf(clsPOOMFunctions.Type.TASK, row)
        Assert.Equal({RecurrenceType.uMONTHLY_NTH, 1, 2, DaysOfWeek.Monday}, {p.RecurrenceType, p.Interval, p.Instance, p.DayOfWeekMask})
        row = TaskRow("Yearly")
        clsPOOMFunctions.CreateTask(row, New Yearly With {.DayOfMonth = 24, .MonthOfYear = MonthList.DECEMBER})
        p = PatternOf(clsPOOMFunctions.Type.TASK, row)
        Assert.Equal({RecurrenceType.uYEARLY, 24, 12}, {p.RecurrenceType, p.DayOfMonth, p.MonthOfYear})
        row = TaskRow("YearlyNth")
        clsPOOMFunctions.CreateTask(row, New YearlyNth With {.Instance = InstanceWeek.FIRSTWEEK, .DayOfWeekMask = DaysOfWeek.Sunday, .MonthOfYear = MonthList.MAY})
        p = PatternOf(clsPOOMFunctions.Type.TASK, row)
        ' FIRSTWEEK is stored as Instance 1, and MAY as month 5.
        Assert.Equal({RecurrenceType.uYEARLY_NTH, 1, DaysOfWeek.Sunday, 5}, {p.RecurrenceType, p.Instance, p.DayOfWeekMask, p.MonthOfYear})
    End Sub

    <Fact>
    Public Sub DailyValuesDoNotShareTheirStartTimeAndStartDate()
        Dim a As New Daily With {.PatternStartDate = #1/4/2027#}
        Dim b As New Daily With {.StartTime = #2/1/2027 9:00:00 AM#}
        Dim row = AppointmentRow("B")
        clsPOOMFunctions.CreateAppointment(row, b)
        ' b has only a StartTime, so its pattern start date is taken from it, time of day
        ' included.
        Assert.Equal(#2/1/2027 9:00:00 AM#, PatternOf(clsPOOMFunctions.Type.APPOINTMENT, row).PatternStartDate)
        ' a keeps its own PatternStartDate, so the two Daily objects hold separate values.
        Assert.Equal(#1/4/2027#, a.PatternStartDate)
    End Sub

    <Fact>
    Public Sub PatternDurationTakesTheEndDateThenNeverEndingThenTheCount()
        ' One object carries all three endings and is changed between the creations below. Each
        ' step shows which ending wins over the ones after it.
        Dim duration As New PatternDuration With {.WithEndDate = #6/30/2027#, .NeverEnding = True, .WithOccurences = 5}
        Dim row = AppointmentRow("End date")
        clsPOOMFunctions.CreateAppointment(row, New Daily With {.PatternDuration = duration})
        Dim p = PatternOf(clsPOOMFunctions.Type.APPOINTMENT, row)
        ' The end date wins, and neither NeverEnding nor the count is stored.
        Assert.Equal({#6/30/2027#, False, 0}, {p.PatternEndDate, p.NoEndDate, p.Occurrences})
        ' With the end date cleared, NeverEnding wins and the count is still dropped.
        duration.WithEndDate = Nothing
        row = AppointmentRow("Never ending")
        clsPOOMFunctions.CreateAppointment(row, New Daily With {.PatternDuration = duration})
        p = PatternOf(clsPOOMFunctions.Type.APPOINTMENT, row)
        Assert.Equal({Date.MinValue, True, 0}, {p.PatternEndDate, p.NoEndDate, p.Occurrences})
        ' Only the count is left, so it becomes Occurrences and the end date stays Date.MinValue.
        duration.NeverEnding = False
        row = AppointmentRow("Count")
        clsPOOMFunctions.CreateAppointment(row, New Daily With {.PatternDuration = duration})
        p = PatternOf(clsPOOMFunctions.Type.APPOINTMENT, row)
        Assert.Equal({Date.MinValue, False, 5}, {p.PatternEndDate, p.NoEndDate, p.Occurrences})
    End Sub

    <Fact>
    Public Sub ReminderCellsAreReadOnlyWhenCellNineIsTrue()
        Dim appointment = AppointmentRow("No reminder")
        ' With REMINDERSET False, the appointment saves although none of the other reminder cells
        ' is filled.
        Assert.True(clsPOOMFunctions.CreateAppointment(appointment))
        Assert.False(Poom.LoadOneItem(clsPOOMFunctions.Type.APPOINTMENT, appointment(0))(fldApp.REMINDERSET))
        appointment(fldApp.REMINDERSET) = True
        ' Setting REMINDERSET True while the sound, options and lead time cells are still DBNull
        ' makes the update return False.
        Assert.False(clsPOOMFunctions.UpdateAppointment(appointment))
        Dim task = TaskRow("No reminder")
        Assert.True(clsPOOMFunctions.CreateTask(task))
        task(fldTask.REMINDERSET) = True
        ' The task with its reminder cells left DBNull behaves the same way.
        Assert.False(clsPOOMFunctions.UpdateTask(task))
    End Sub

    <Fact>
    Public Sub RecipientsAreCopiedOnlyForMeetings()
        Dim recipients As New RecipientCollection
        recipients.Add("Anna").Address = "anna@example.org"
        Dim row = AppointmentRow("Not a meeting")
        row(fldApp.RECIPIENTS) = recipients
        ' As a non-meeting, the appointment is saved with no recipients at all.
        clsPOOMFunctions.CreateAppointment(row)
        Assert.Equal("", Invited(Poom.LoadOneItem(clsPOOMFunctions.Type.APPOINTMENT, row(0))))
        row(fldApp.MEETINGSTATUS) = MeetingStatus.uMEETING
        ' Once marked a meeting, the update copies the recipients.
        clsPOOMFunctions.UpdateAppointment(row)
        row(fldApp.MEETINGSTATUS) = MeetingStatus.uNONMEETING
        row(fldApp.RECIPIENTS) = New RecipientCollection
        ' A non-meeting update with an empty collection leaves the stored recipients and status 1,
        ' since recipients are written only for meetings.
        clsPOOMFunctions.UpdateAppointment(row)
        Dim saved = Poom.LoadOneItem(clsPOOMFunctions.Type.APPOINTMENT, row(0))
        Assert.Equal("Anna <anna@example.org>;", Invited(saved))
        Assert.Equal(1, saved(fldApp.MEETINGSTATUS))
    End Sub

    <Fact>
    Public Sub DailyTaskTakesTheStartDateElseTheDueDateAndSkipsMidnightZero()
        Dim row = TaskRow("Both dates")
        ' With both dates set, a daily task keeps its start date and is saved with a due date of
        ' Date.MinValue.
        clsPOOMFunctions.CreateTask(row, New Daily With {.Interval = 1})
        Dim saved = Poom.LoadOneItem(clsPOOMFunctions.Type.TASK, row(0))
        Assert.Equal({Start, Date.MinValue}, {saved(fldTask.STARTDATE), saved(fldTask.DUEDATE)})
        row = TaskRow("Due date only")
        ' With the start date cleared to Date.MinValue, the due date is kept instead.
        row(fldTask.STARTDATE) = Date.MinValue
        Assert.True(clsPOOMFunctions.CreateTask(row, New Daily With {.Interval = 1}))
        saved = Poom.LoadOneItem(clsPOOMFunctions.Type.TASK, row(0))
        Assert.Equal({Date.MinValue, Start.AddDays(4)}, {saved(fldTask.STARTDATE), saved(fldTask.DUEDATE)})
    End Sub

    <Fact>
    Public Sub ARowThatCannotBeConvertedGivesFalse()
        Dim appointment = AppointmentRow("Bad")
        appointment(fldApp.LOCATION) = DBNull.Value
        ' A DBNull location makes the conversion fail, so the call gives False and no Oid is
        ' written into cell 0.
        Assert.False(clsPOOMFunctions.CreateAppointment(appointment, New Weekly))
        Assert.Equal(DBNull.Value, appointment(0))
        Dim task = TaskRow("Bad")
        task(fldTask.DUEDATE) = DBNull.Value
        ' A DBNull due date makes CreateTask give False in the same way.
        Assert.False(clsPOOMFunctions.CreateTask(task))
    End Sub

    <Fact>
    Public Sub AnOidThatMatchesNothing()
        Dim appointment = AppointmentRow("Missing")
        appointment(0) = Integer.MaxValue
        ' An unknown Oid makes both forms of UpdateAppointment give False, and UpdateTask and
        ' UpdateContact do the same.
        Assert.False(clsPOOMFunctions.UpdateAppointment(appointment, New Daily))
        Assert.False(clsPOOMFunctions.UpdateAppointment(appointment))
        Dim task = TaskRow("Missing")
        task(0) = Integer.MaxValue
        Assert.False(clsPOOMFunctions.UpdateTask(task))
        Dim contact = ContactRow("Missing")
        contact(0) = Integer.MaxValue
        Assert.False(Poom.UpdateContact(contact))
        ' DeleteItem and LoadItems with an unknown Oid throw instead of giving False or an empty
        ' table.
        Assert.ThrowsAny(Of Exception)(Function() Poom.DeleteItem(clsPOOMFunctions.Type.CONTACT, Integer.MaxValue))
        Assert.ThrowsAny(Of Exception)(Function() Poom.LoadItems(clsPOOMFunctions.Type.TASK, False, CStr(Integer.MaxValue)))
    End Sub
End Class
