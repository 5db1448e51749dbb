using System;
using System.IO;
using System.Runtime.Serialization;
using System.Xml;

/// <summary>
/// Copies the folder of a user control task into a web application, or deletes it from there, when the
/// actions of the web application are executed.
/// </summary>
[Serializable()]
public class TaskControlDirectoryCopyDelete : ActionBase
{
    private bool _isDelete;
    private string _sourcePath;
    private string _destinationPath;
    private bool _recursive;

    public TaskControlDirectoryCopyDelete()
    {
        _actionType = ActionType.DirectoryCopyDelete;
    }

    public TaskControlDirectoryCopyDelete(SerializationInfo info, StreamingContext context)
        : base(info, context)
    {
        _isDelete = info.GetBoolean("IsDelete");
        _sourcePath = info.GetString("SourcePath");
        _destinationPath = info.GetString("DestinationPath");
        _recursive = info.GetBoolean("Recursive");
    }

    /// <summary>
    /// Makes this action copy the folder of a user control task into the web application.
    /// </summary>
    /// <param name="sourceFilePhysicalPath">The physical path of the user control of the task; its folder is copied.</param>
    /// <param name="destinationFileRelativePath">The application relative path of the user control in the web application (e.g. ~/TaskControls/MyTask/MyTask.ascx).</param>
    public void SetDirectoryCopy(string sourceFilePhysicalPath, string destinationFileRelativePath)
    {
        _isDelete = false;
        _sourcePath = sourceFilePhysicalPath;
        _destinationPath = destinationFileRelativePath;
    }

    /// <summary>
    /// Makes this action delete the folder of a user control task from the web application.
    /// </summary>
    /// <param name="fileRelativePath">The application relative path of the user control in the web application.</param>
    /// <param name="recursive">Whether the sub folders are deleted too.</param>
    public void SerDirectoryDelete(string fileRelativePath, bool recursive)
    {
        _isDelete = true;
        _sourcePath = null;
        _destinationPath = fileRelativePath;
        _recursive = recursive;
    }

    /// <summary>
    /// Copies or deletes the folder.
    /// </summary>
    /// <param name="websitePath">The physical path of the web application.</param>
    /// <param name="message">Empty; failures are thrown.</param>
    public override bool Execute(string websitePath, out string message)
    {
        message = string.Empty;
        // the folder of the user control, relative to the web application, e.g. TaskControls/MyTask/
        string relativeDirectory = _destinationPath.Substring(0, _destinationPath.LastIndexOf('/') + 1).TrimStart('~', '/');
        string destinationDirectory = Path.Combine(websitePath, relativeDirectory.Replace('/', Path.DirectorySeparatorChar));

        if (_isDelete)
        {
            if (Directory.Exists(destinationDirectory))
                Directory.Delete(destinationDirectory, _recursive);
        }
        else
        {
            CopyDirectory(new DirectoryInfo(Path.GetDirectoryName(_sourcePath)), destinationDirectory);
        }
        return true;
    }

    private static void CopyDirectory(DirectoryInfo source, string destinationDirectory)
    {
        Directory.CreateDirectory(destinationDirectory);
        foreach (FileInfo file in source.GetFiles())
        {
            file.CopyTo(Path.Combine(destinationDirectory, file.Name), true);
        }
        foreach (DirectoryInfo directory in source.GetDirectories())
        {
            CopyDirectory(directory, Path.Combine(destinationDirectory, directory.Name));
        }
    }

    public override void ReadXml(XmlReader reader)
    {
        base.ReadXml(reader);
        _isDelete = XmlConvert.ToBoolean(reader.GetAttribute("IsDelete"));
        _sourcePath = reader.GetAttribute("SourcePath");
        _destinationPath = reader.GetAttribute("DestinationPath");
        _recursive = XmlConvert.ToBoolean(reader.GetAttribute("Recursive"));
    }

    public override void WriteXml(XmlWriter writer)
    {
        base.WriteXml(writer);
        writer.WriteAttributeString("IsDelete", XmlConvert.ToString(_isDelete));
        if (_sourcePath != null) writer.WriteAttributeString("SourcePath", _sourcePath);
        writer.WriteAttributeString("DestinationPath", _destinationPath);
        writer.WriteAttributeString("Recursive", XmlConvert.ToString(_recursive));
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
        base.GetObjectData(info, context);
        info.AddValue("IsDelete", _isDelete);
        info.AddValue("SourcePath", _sourcePath);
        info.AddValue("DestinationPath", _destinationPath);
        info.AddValue("Recursive", _recursive);
    }
}
