/*
 * Keeps a most-recently-used list of up to five file paths, shared through one instance that is
 * created on first access. Creating that instance reads the list back from an XML file under the
 * user's application-data folder. Adding a new path puts it at the front and drops the oldest
 * entry when the list is full, then rewrites the file with XmlSerializer.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;

namespace DaylightAnalysisResults.UI
{
	public class RecentFiles
	{
		private RecentFiles()
		{
			load();
		}

		private static RecentFiles instance;
		public static RecentFiles Instance
		{
			get
			{
				if (instance == null)
				{
					instance = new RecentFiles();
				}
				return instance;
			}
		}

		static string storagePathField = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Path.Combine("CYDAFEN", "TAS", "DaylightAnalysisWizardResults"));
		static string storageFileName = "RecentFilesList.xml";
		static string storageFilePathFull = Path.Combine(storagePathField, storageFileName);

		List<string> filePaths;

		public void add(string FilePath)
		{
			if (filePaths == null)
			{
				filePaths = new List<string>();
			}
			// A path already in the list is moved to the front so it never appears twice; this
			// branch returns before save, so the file is not rewritten for it.
			if (filePaths.Contains(FilePath))
			{
				FilePaths.Remove(FilePath);
				filePaths.Insert(0, FilePath);
				return;
			}
			else
			{
				// Example: with entries A,B,C,D,E, adding F removes E and leaves F,A,B,C,D.
				if (UsedCount >= maxQueueLength)
				{
					filePaths.RemoveAt(filePaths.Count - 1);
					filePaths.Insert(0, FilePath);
				}
				else
				{
					filePaths.Insert(0, FilePath);
				}
			}

			save();
		}

		public List<string> FilePaths
		{
			get
			{
				if (filePaths != null)
				{
					return filePaths;
				}
				else
				{
					// When nothing has been loaded or added, each call returns a new empty list
					// rather than the backing field, so changes to it are not kept.
					return new List<string>();
				}
			}
		}

		private int UsedCount
		{
			get
			{
				// Only non-null entries count toward the five-entry limit.
				if (filePaths == null)
					return 0;
				int i = 0;
				foreach (var e in filePaths)
				{
					if (e != null)
					{
						i++;
					}
				}
				return i;
			}
		}

		private const int maxQueueLength = 5;

		private void save()
		{
			if (filePaths == null)
				return;
			if (!Directory.Exists(storagePathField))
			{
				Directory.CreateDirectory(storagePathField);
			}
			XmlSerializer serializer = new XmlSerializer(typeof(List<string>));
			using (StreamWriter fs = new StreamWriter(storageFilePathFull))
				serializer.Serialize(fs, this.filePaths);
		}

		/// <summary>
		/// filePaths stays null when no file exists yet; add creates the list on first use.
		/// </summary>
		private void load()
		{
			if (!File.Exists(storageFilePathFull))
				return;
			XmlSerializer serializer = new XmlSerializer(typeof(List<string>));
			using (XmlReader fs = XmlReader.Create(storageFilePathFull))
				filePaths = (List<string>)serializer.Deserialize(fs);
		}
	}
}
