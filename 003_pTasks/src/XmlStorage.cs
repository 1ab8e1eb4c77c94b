/*
 * Writes any object to an XML file with XmlSerializer and reads it back into a given type. Loading
 * returns default(T) when the file is missing, or when it cannot be deserialized, in which case
 * the user is told in a message box.
 */
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;

    public static class XmlStorage
	{
		/// <summary>
		/// Saves XML file in selected path.
		/// </summary>
		public static void SaveToXmlFile(object tree, string path)
		{
			XmlSerializer serializer = new XmlSerializer(tree.GetType());
			// Encoding.Unicode writes UTF-16, and FileMode.Create replaces any existing file.
			XmlTextWriter writer = new XmlTextWriter(new FileStream(path, FileMode.Create), Encoding.Unicode);

			serializer.Serialize(writer, tree);
			writer.Close();
		}

		/// <summary>
		/// Creates tree, which structure is determined by input XML file.
		/// </summary>
		public static T LoadFromXmlFile<T>(string path)
		{
			if (!File.Exists(path)) { return default(T); }

			T tree;
			tree = default(T);
			XmlSerializer serializer = new XmlSerializer(typeof(T));
			FileStream stream = new FileStream(path, FileMode.Open);
			XmlTextReader reader = new XmlTextReader(stream);
			// With no resolver set, external DTDs and entities referenced by the file are not
			// fetched.
			reader.XmlResolver = null;

			try { tree = (T)serializer.Deserialize(reader); }
			catch { MessageBox.Show(StringTable.GetString(843171207) + Path.GetFileName(path) + StringTable.GetString(843171227)); }

			stream.Close();
			reader.Close();
			return tree;
		}
	}
