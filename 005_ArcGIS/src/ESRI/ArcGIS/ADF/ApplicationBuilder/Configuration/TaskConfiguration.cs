using System;
using System.IO;
using System.Xml.Serialization;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration
{
	/// <summary>
	/// The catalogue of the tasks that can be added to a web application, kept in the tasks config file
	/// (AppSettings.TasksConfigFile), e.g.
	/// &lt;TaskConfiguration&gt;&lt;Task Name="..." DisplayName="..." Type="..." TagPrefix="..." TaskControl="..." /&gt;&lt;/TaskConfiguration&gt;
	/// </summary>
	[XmlRoot("TaskConfiguration")]
	public class TaskConfiguration
	{
		private static object _lockobject = new object();
		private TaskInfo[] _tasks = new TaskInfo[0];

		/// <summary>
		/// Deserializes the tasks config file and returns the tasks it lists
		/// </summary>
		/// <returns></returns>
		public static TaskInfo[] GetTasks()
		{
			string configFile = global::AppSettings.TasksConfigFile;
			string path = global::AppSettings.MapPath(configFile);
			TaskConfiguration configuration = null;

			lock (_lockobject)
			{
				XmlSerializer deserializer = new XmlSerializer(typeof(TaskConfiguration));
				using (FileStream fs = new FileStream(path, FileMode.Open, FileAccess.Read))
				{
					configuration = (TaskConfiguration)deserializer.Deserialize(fs);
				}
			}

			return configuration.Tasks;
		}

		/// <summary>
		/// Returns the task with the given name; when a task control is given, the task whose user control
		/// is that one, either where the tasks are installed or where it is copied in a web application.
		/// </summary>
		/// <param name="name">the name of the task</param>
		/// <param name="taskControl">the application relative path of the task's user control, or empty</param>
		public static TaskInfo FindTask(string name, string taskControl)
		{
			foreach (TaskInfo task in GetTasks())
			{
				if (!string.Equals(task.Name, name, StringComparison.InvariantCultureIgnoreCase))
					continue;

				if (string.IsNullOrEmpty(taskControl)
					|| string.Compare(task.TaskControl, taskControl, true) == 0
					|| string.Compare(task.GenerateTaskControlRelativePath(global::AppSettings.UserControlTasksDestinationPath), taskControl, true) == 0)
					return task;
			}

			return null;
		}

		#region Properties
		[XmlElement("Task")]
		public TaskInfo[] Tasks
		{
			get { return _tasks; }
			set { _tasks = value; }
		}
		#endregion
	}
}
