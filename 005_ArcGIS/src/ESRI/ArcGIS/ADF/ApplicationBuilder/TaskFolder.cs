/*
 * Tree node that groups TaskInfo items and child folders under a name; both lists are created with
 * the object and have no setters, so callers fill them in place and never see null.
 */
using System.Collections.Generic;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder
{
	public class TaskFolder
	{
		string _folderName;
		List<TaskInfo> _tasks = new List<TaskInfo>();
		List<TaskFolder> _taskFolders = new List<TaskFolder>();
		public TaskFolder(string folderName)
		{
			this._folderName = folderName;
		}
		public string FolderName
		{
			get { return _folderName; }
			set { _folderName = value; }
		}
		public List<TaskInfo> Tasks
		{
			get { return _tasks; }			
		}
		public List<TaskFolder> TaskFolders
		{
			get { return _taskFolders;}
		}

	}
}
