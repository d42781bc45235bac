// Stand-in for the Microsoft.Win32.TaskScheduler library, whose tasks live in Windows' Task
// Scheduler service (COM), which cannot run here. Not that library's code: it holds only the members
// this program calls. Each registered task is kept as an XML file named after the task in the tasks
// folder ($TASK_SCHEDULER_FOLDER, else the common application data folder's TaskScheduler\Tasks).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.Win32.TaskScheduler {

  public class TaskService : IDisposable {
    public static string TasksFolder {
      get {
        return Environment.GetEnvironmentVariable("TASK_SCHEDULER_FOLDER")
          ?? Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "TaskScheduler", "Tasks");
      }
    }

    public TaskFolder RootFolder { get; } = new TaskFolder();

    public TaskDefinition NewTask() {
      return new TaskDefinition();
    }

    public void Dispose() {
    }
  }

  public class RegistrationInfo {
    public string Description { get; set; }
  }

  public abstract class Trigger {
    public DateTime StartBoundary { get; set; } = DateTime.Now;
    internal abstract XElement ToXml();
  }

  public class DailyTrigger : Trigger {
    public short DaysInterval { get; set; } = 1;

    public DailyTrigger(short daysInterval = 1) {
      DaysInterval = daysInterval;
    }

    internal override XElement ToXml() {
      return new XElement("CalendarTrigger", new XElement("StartBoundary", StartBoundary.ToString("s")),
        new XElement("ScheduleByDay", new XElement("DaysInterval", DaysInterval)));
    }
  }

  public abstract class Action {
    internal abstract XElement ToXml();
  }

  public class ExecAction : Action {
    public string Path { get; set; }
    public string Arguments { get; set; }
    public string WorkingDirectory { get; set; }

    public ExecAction(string path, string arguments = null, string workingDirectory = null) {
      Path = path;
      Arguments = arguments;
      WorkingDirectory = workingDirectory;
    }

    internal override XElement ToXml() {
      return new XElement("Exec", new XElement("Command", Path), new XElement("Arguments", Arguments), new XElement("WorkingDirectory", WorkingDirectory));
    }
  }

  public class TaskDefinition {
    public RegistrationInfo RegistrationInfo { get; } = new RegistrationInfo();
    public List<Trigger> Triggers { get; } = new List<Trigger>();
    public List<Action> Actions { get; } = new List<Action>();
  }

  public class TaskFolder {
    /// <summary>
    /// Registers the task under its name, replacing a task of that name.
    /// </summary>
    public void RegisterTaskDefinition(string path, TaskDefinition definition) {
      Directory.CreateDirectory(TaskService.TasksFolder);
      new XElement("Task",
        new XElement("RegistrationInfo", new XElement("Description", definition.RegistrationInfo.Description)),
        new XElement("Triggers", definition.Triggers.Select(t => t.ToXml())),
        new XElement("Actions", definition.Actions.Select(a => a.ToXml()))).Save(System.IO.Path.Combine(TaskService.TasksFolder, path + ".xml"));
    }
  }

}
