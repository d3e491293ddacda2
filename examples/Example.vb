''' <summary>
''' Calls the library as a Pocket PC program would and prints what comes back. Arguments: the
''' database file and an SQL script.
''' </summary>
Module Example
    Sub Main(ByVal args() As String)
        Dim db As New clsDBaseFunctions
        ' connect(True, path) opens the file named by the first argument and returns a string,
        ' which is printed as is. DBaseTests show the possible results: "True" once the file is
        ' open, a text naming the path when the file can't be opened, and Nothing when the
        ' connection was already open.
        Console.WriteLine("Open database: " & db.connect(True, args(0)))
        ' ReadSQLFile only reads the script named by the second argument and gives one entry per
        ' statement. The lines of a statement are joined, and blank and # lines are dropped.
        For Each statement As String In db.ReadSQLFile(args(1))
            Console.WriteLine("Statement: " & statement)
        Next

        Dim poom As New clsPOOMFunctions
        ' GenerateDatarow gives a row of the kind's table that is not added to that table. Its
        ' cells are reached by the fldCont positions.
        Dim contact = poom.GenerateDatarow(clsPOOMFunctions.Type.CONTACT)
        contact(fldCont.FIRSTNAME) = "Anna"
        contact(fldCont.LASTNAME) = "Berger"
        ' CreateItem saves the contact and writes its new Oid into the OID cell. UpdateContact and
        ' LoadOneItem further down find the contact only through that cell.
        poom.CreateItem(contact)

        ' Every cell the appointment conversion reads is filled below. A DBNull in one of them,
        ' such as LOCATION, makes CreateAppointment return False instead of saving.
        Dim appointment = poom.GenerateDatarow(clsPOOMFunctions.Type.APPOINTMENT)
        appointment(fldApp.SUBJECT) = "Team meeting"
        appointment(fldApp.LOCATION) = "Room 1"
        appointment(fldApp.START) = #1/4/2027 9:00:00 AM#
        appointment(fldApp.eEND) = #1/4/2027 10:00:00 AM#
        appointment(fldApp.ALLDAYEVENT) = False
        appointment(fldApp.REMINDERSET) = False
        appointment(fldApp.CATEGORIES) = "Work"
        appointment(fldApp.MEETINGSTATUS) = MeetingStatus.uNONMEETING
        appointment(fldApp.BUSYSTATUS) = BusyStatus.uBUSY
        appointment(fldApp.SENSITIVITY) = Sensitivity.uNORMAL
        ' The pattern recurs on one Monday a week from the start time. It has no end date and
        ' NeverEnding is unset, so the ten occurrences set next decide when it stops.
        Dim weekly As New Weekly With {.Interval = 1, .DayOfWeekMask = DaysOfWeek.Monday, .StartTime = #1/4/2027 9:00:00 AM#}
        weekly.PatternDuration.WithOccurences = 10
        ' CreateAppointment and CreateTask are Shared, unlike CreateItem, and take the pattern as
        ' an optional second argument.
        clsPOOMFunctions.CreateAppointment(appointment, weekly)

        Dim task = poom.GenerateDatarow(clsPOOMFunctions.Type.TASK)
        task(fldTask.SUBJECT) = "Write report"
        task(fldTask.IMPORTANCE) = Importance.uHIGH
        task(fldTask.COMPLETE) = False
        task(fldTask.STARTDATE) = #1/4/2027#
        task(fldTask.DUEDATE) = #1/8/2027#
        task(fldTask.REMINDERSET) = False
        task(fldTask.CATEGORIES) = "Work"
        task(fldTask.SENSITIVITY) = Sensitivity.uNORMAL
        task(fldTask.TEAMTASK) = False
        task(fldTask.BODY) = ""
        clsPOOMFunctions.CreateTask(task)

        For Each row As DataRow In poom.LoadItems(clsPOOMFunctions.Type.CONTACT, True).Rows
            Console.WriteLine("Contact " & row(fldCont.OID) & ": " & row(fldCont.FIRSTNAME) & " " & row(fldCont.LASTNAME))
        Next
        For Each row As DataRow In poom.LoadItems(clsPOOMFunctions.Type.APPOINTMENT, True).Rows
            ' For the weekly appointment this prints uWEEKLY, Monday and 10. All three are read
            ' from the pattern object kept in the RECURRENCEPATTERN cell.
            Dim pattern As RecurrencePattern = row(fldApp.RECURRENCEPATTERN)
            Console.WriteLine("Appointment " & row(fldApp.OID) & ": " & row(fldApp.SUBJECT) & ", " & pattern.RecurrenceType.ToString() &
                              " on " & pattern.DayOfWeekMask.ToString() & ", " & pattern.Occurrences & " times")
        Next
        For Each row As DataRow In poom.LoadItems(clsPOOMFunctions.Type.TASK, True).Rows
            Console.WriteLine("Task " & row(fldTask.OID) & ": " & row(fldTask.SUBJECT) & ", due " & CDate(row(fldTask.DUEDATE)).ToShortDateString())
        Next

        contact(fldCont.LASTNAME) = "Keller"
        ' LoadOneItem reads the contact back from the store by its Oid, so the printed last name
        ' is the stored one, not the row's.
        Console.WriteLine("Update contact: " & poom.UpdateContact(contact) & ", last name now " &
                          poom.LoadOneItem(clsPOOMFunctions.Type.CONTACT, contact(fldCont.OID))(fldCont.LASTNAME))
        Console.WriteLine("Delete task: " & poom.DeleteItem(clsPOOMFunctions.Type.TASK, task(fldTask.OID)) &
                          ", tasks left: " & poom.LoadItems(clsPOOMFunctions.Type.TASK, True).Rows.Count)

        Dim screen As New Form With {.ClientSize = New Size(240, 268)}
        screen.Show()
        Dim images As New ImageList
        For Each colour In {Color.Red, Color.Yellow, Color.Green}
            Dim image As New Bitmap(16, 16)
            Graphics.FromImage(image).Clear(colour)
            images.Images.Add(image)
        Next
        ' With True the constructor adds the message Panel to the form, which the lookup further
        ' down finds with Single.
        Dim functions As New clsSystemFunctions(screen, True)
        ' The status picks both the image and the colour: 0 is red, 1 yellow and 2 green, in the
        ' order of the image list built above.
        functions.ShowSystemMessage(images, "Contact saved", 2)
        ' The message slides up on the form's timer: one pixel every 30 ms.
        Dim clock = Diagnostics.Stopwatch.StartNew()
        ' At one pixel every 30 ms, the 18 pixel slide takes about 540 ms. After a second the
        ' message has come to rest 18 pixels above the bottom edge, at 268 - 18 = 250.
        Do While clock.ElapsedMilliseconds < 1000
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Dim message = screen.Controls.OfType(Of Panel)().Single()
        Console.WriteLine("Status message: " & message.BackColor.Name & ", """ & message.Controls.OfType(Of Label)().Single().Text &
                          """ at " & message.Top)
        screen.Close()

        Console.WriteLine("Close database: " & db.connect(False))
        ' After Dispose, LoadItems on this object finds no items, so Dispose comes after every
        ' other call on the store.
        poom.Dispose()
        Console.WriteLine("Pocket Outlook let go")
    End Sub
End Module
