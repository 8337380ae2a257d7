/*
 * Holds a process-wide list of projects and reads and writes ProjectSettings as XML. One
 * XmlSerializer is built once in the static constructor and shared by LoadSettings and
 * SaveSettings. Projects stay in insertion order, and removing a project also disposes it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using SyraVik.Workshop.Settings;

// ReSharper disable LocalizableElement

namespace SyraVik.Workshop.Projects
{
    public static class ProjectManager
    {
        private static XmlSerializer _formatter;
        private static List<Project> _projects;

        public static IEnumerable<Project> Projects => _projects;

        public static event Action<Project> Added;

        public static event Action<Project> Removed;

        static ProjectManager()
        {
            _projects = new List<Project>();
            _formatter = new XmlSerializer(typeof(ProjectSettings));
        }

        public static void AddProject(Project project)
        {
            _projects.Add(project);
        }

        public static Project GetProject(string key)
        {
            // Returns the first project whose Name equals key by ordinal comparison, or null if
            // none matches.
            return _projects.Find(x => x.Name == key);
        }

        public static void RemoveProject(Project project)
        {
            // Dispose runs even when the project was not in the list, because Remove's result is
            // not checked.
            _projects.Remove(project);
            project.Dispose();
        }

        public static ProjectSettings LoadSettings(string path)
        {
            // FileMode.Open throws if the file does not exist. A missing file is never treated as
            // default settings.
            using (var fs = new FileStream(path, FileMode.Open))
            {
                return (ProjectSettings)_formatter.Deserialize(fs);
            }
        }

        public static void SaveSettings(string path, ProjectSettings settings)
        {
            // Serialized to memory first, so a failed serialize leaves an existing file untouched.
            using (var buffer = new MemoryStream())
            {
                _formatter.Serialize(buffer, settings);
                // FileMode.Create truncates an existing file before the buffered XML is copied in.
                using (var fs = new FileStream(path, FileMode.Create))
                    buffer.WriteTo(fs);
            }
        }
    }
}
