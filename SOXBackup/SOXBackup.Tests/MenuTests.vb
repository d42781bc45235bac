Imports SOXBackup.Tests.StartTests

''' <summary>
''' The scheduled task button and the Archives menu.
''' </summary>
Public Class MenuTests

    <Fact>
    Public Sub TheScheduledTaskRunsTheProgramOnTheSettingsFileDaily()
        Dim sFile As String = Path.Combine(BackupRunTests.NewFolder("task"), "job.xml")
        ' A random suffix keeps the job name unique from run to run.
        SaveSettings(New SOXBackupSettings With {.JobName = "Nightly " & Guid.NewGuid().ToString("N").Substring(0, 6)}, sFile)
        Using form As frmSetup = SetupWindowTests.OpenWindow(sFile), answers As New Dialogs(form)
            Click(form.btnCreateScheduledTask)
            ' The created task is read back as XML from the folder named by TASK_SCHEDULER_FOLDER,
            ' with the task name as the file name.
            Dim task As XDocument = XDocument.Load(Path.Combine(Environment.GetEnvironmentVariable("TASK_SCHEDULER_FOLDER"), form.txtTaskName.Text & ".xml"))
            Assert.Equal(Application.ExecutablePath, task.Descendants("Command").Single().Value)
            ' The settings path is wrapped in quotes so that a path with spaces arrives as one
            ' argument.
            Assert.Equal("""" & sFile & """", task.Descendants("Arguments").Single().Value)
            Assert.Equal("1", task.Descendants("DaysInterval").Single().Value)
            ' Together with DaysInterval 1, this means the task runs daily at 01:00.
            Assert.EndsWith("T01:00:00", task.Descendants("StartBoundary").Single().Value)
            Assert.Contains("every day", answers.Messages.Single())
        End Using
    End Sub

    <Fact>
    Public Sub TheArchivesMenuListsDatedFoldersAndOffersToDecompressDownloads()
        Dim sTarget As String = BackupRunTests.NewFolder("archive")
        ' Only folders named yyyy_MM_dd are listed, so "2026_1_4" without zero padding is left
        ' out. A Decompress item is offered only for a Download folder that holds the first
        ' volume.
        Directory.CreateDirectory(Path.Combine(sTarget, "2026_01_02", "Download"))
        File.WriteAllText(Path.Combine(sTarget, "2026_01_02", "Download", "SOXBackup.7z.001"), "")
        Directory.CreateDirectory(Path.Combine(sTarget, "2026_01_03", "Dump"))
        Directory.CreateDirectory(Path.Combine(sTarget, "2026_1_4"))
        Dim sFile As String = Path.Combine(sTarget, "job.xml")
        SaveSettings(New SOXBackupSettings With {.TargetFolder = sTarget}, sFile)
        Using form As frmSetup = SetupWindowTests.OpenWindow(sFile)
            ' The menu is filled when its drop-down opens, so that handler is raised before the
            ' items are read.
            Raise(form, "ArchiveToolStripMenuItem_DropDownOpening")
            Dim items = form.ArchiveToolStripMenuItem.DropDownItems.Cast(Of ToolStripMenuItem)()
            Assert.Equal({"2026_01_02", "2026_01_03"}, items.Select(Function(i) i.Text).OrderBy(Function(t) t))
            ' The Decompress item is named "Decompress_" followed by the folder name.
            Assert.Equal({"Decompress_2026_01_02"}, items.Single(Function(i) i.Text = "2026_01_02").DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Name))
            Assert.Empty(items.Single(Function(i) i.Text = "2026_01_03").DropDownItems)
        End Using
    End Sub

End Class
