/*
 * Keeps application settings in memory as text values under keys of the form "element:attribute",
 * and reads and writes them as an XML file in the Storage folder. In that file, a root element
 * named Settings has child elements that carry the settings as attributes. A caller constructs it
 * with a file name, calls LoadFromFile, then reads with Get and changes values with Set or
 * SetIfNonexistent. SaveToFile writes every setting marked Persist, and with AutoSave on, each Set
 * that changes a value writes the file at once. Values are stored as strings from Convert.ToString
 * and turned back with Convert.ChangeType.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Xml;

using NLog;

namespace StockTicker.Utility
{
    public class Settings
    {
        /// <summary>
        /// raiseEvent is the only caller, and it passes a list holding just the one changed key.
        /// </summary>
        public delegate void SettingChangedHandler(object sender, List<string> changedSettings);

        public static string SettingsFileName = "Settings.dat";
        private static string mainSettingsGroupName = "Settings";
        private NLog.Logger logger = NLog.LogManager.GetCurrentClassLogger();
        private string mFileName;
        /// <summary>
        /// Keys must be "element:attribute" strings: SaveToFile throws unless each persisted key
        /// has exactly one ':', and loading builds keys in the same shape.
        /// </summary>
        private Dictionary<string, Setting> mSettings = new Dictionary<string, Setting>();
        /// <summary>
        /// Set only when LoadFromFile finds no settings file; nothing in this class clears it
        /// again.
        /// </summary>
        private bool mFirstRun;

        /// <summary>
        /// When new settings are added using Set, the system will automatically
        /// save them to disk. Otherwise, we have to call SaveToFile()
        /// </summary>
        private bool mAutoSave;

        private SettingChangedHandler onSettingChanged;

        /// <summary>
        /// The name is taken relative to Storage.GetStoragePath(), and nothing is read until
        /// LoadFromFile.
        /// </summary>
        public Settings(string fileName)
        {
            if (fileName == null)
                throw new ArgumentNullException(@"File name cannot be null");
            if (fileName.Length == 0)
                throw new ArgumentException(@"File name cannot be null");

            mFileName = fileName;
        }

        public bool AutoSave
        {
            get { return mAutoSave; }
            set { mAutoSave = value; }
        }

        #region Public Members
        
        /// <summary>
        /// Load settings from file
        /// </summary>
        public bool LoadFromFile()
        {
            if (mFileName == null || mFileName.Length == 0)
                throw new InvalidOperationException();

            // This existence check joins the path with Path.Combine, while Storage.LoadFromFile
            // joins it with a separator; for a plain file name both reach the same file.
            string filePath = Path.Combine(Storage.GetStoragePath(), mFileName);
            

            // Don't load anything, the file doesn't exist
            if (File.Exists(filePath) != true)
            {
                // A missing file is not an error. It marks the first run, returns true and leaves
                // the current settings as they are, so defaults set earlier remain.
                logger.Warn("Unable to load configuration file " + filePath + ", first run");
                mFirstRun = true;
                return true;
            }
            else
            {
                logger.Info("Loading configuration from file " + filePath);
            }
            try
            {
                // Load data
                string result = "";
                // The loaded result replaces the whole dictionary, so values set before loading
                // are lost when a file exists. Read or parse failures, including a DTD in the
                // file, are logged and return false, with the old settings kept.
                result = Storage.LoadFromFile(mFileName);

                // Deserialize and load into memory property bag
                mSettings = deserializeSettingsString(result);

                return true;
            }
            catch (Exception ex)
            {
                logger.ErrorException("Error loading settings", ex);
                return false;
            }
        }
        /// <summary>
        /// Save settings to file
        /// </summary>
        public void SaveToFile()
        {
            if (mFileName == null || mFileName.Length == 0)
                throw new InvalidOperationException();

            // The string is fully built before the file is touched, so a bad key aborts the save
            // without overwriting the existing file.
            string data = GetSerializedSettingsString(mSettings);
            Storage.SaveToFile(data, mFileName);
        }

        /// <summary>
        /// Set a setting if no such setting exists, otherwise ignore
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="settingName"></param>
        /// <param name="defaultValue"></param>
        public void SetIfNonexistent<T>(string settingName, T defaultValue)
        {
            // An existing value is never changed here, and neither branch saves, even with
            // AutoSave on. The stored string is compared with defaultValue as an object. For a
            // non-string T the two are never equal, so the event fires whenever the key exists;
            // for a string T it fires only when the text differs.
            if (mSettings.ContainsKey(settingName))
            {
                if (mSettings[settingName].Value.Equals(defaultValue) != true)
                {
                    raiseEvent(settingName);
                }
            }
            else
            {
                Setting setting = new Setting();
                setting.Value = Convert.ToString(defaultValue);
                mSettings[settingName] = setting;
                raiseEvent(settingName);
            }
        }

        /// <summary>
        /// Set an explicit string to a key
        /// </summary>
        /// <param name="settingName"></param>
        /// <param name="settingValue"></param>
        public void Set<T>(string settingName, T settingValue)
        {
            // Persist defaults to true, so values set this way are written to the file.
            Set(settingName, settingValue, true);
        }

        /// <summary>
        /// Set an explicit string or integer to a key
        /// </summary>
        /// <param name="settingName"></param>
        /// <param name="settingValue"></param>
        /// <param name="persist">Whether or not to persist the setting when 
        /// the application stops(Writes the setting to a file)</param>
        public void Set<T>(string settingName, T settingValue, bool persist)
        {
            // Values are compared as text, so setting 5 when "5" is stored does nothing: no save
            // and no event. A change replaces the Setting, so its Persist flag becomes the one
            // passed in this call.
            if (!mSettings.ContainsKey(settingName) || 
                !mSettings[settingName].Value.Equals(Convert.ToString(settingValue)))
            {
                Setting setting = new Setting();
                setting.Value = Convert.ToString(settingValue);
                setting.Persist = persist;
                mSettings[settingName] = setting;

                // AutoSave rewrites the whole file on every change, before any handler runs.
                if (AutoSave)
                    SaveToFile();

                raiseEvent(settingName);

            }
        }

        /// <summary>
        /// Retrieve a setting from file. If the file doesn't exist, 
        /// returns the default values per type: <c>String.Empty</c>, 
        /// <c>-1</c>, or <c>false</c>
        /// </summary>
        /// <param name="settingName"></param>
        /// <returns></returns>
        public T Get<T>(string settingName)
        {
            // A missing key gives "" for string and false for bool. For any other T it gives "-1"
            // converted to T, such as -1 for int, and a T that cannot be made from "-1" throws.
            if (!mSettings.ContainsKey(settingName))
            {
                if (typeof(T) == typeof(String))
                    return (T)Convert.ChangeType(String.Empty, typeof(T));
                if (typeof(T) == typeof(bool))
                    return (T)Convert.ChangeType(false, typeof(T));
                else
                    return (T)Convert.ChangeType(@"-1", typeof(T));
            }
            // The stored text is parsed back into T: a bool saved as "True" comes back as true,
            // and text that does not fit T throws.
            return (T)Convert.ChangeType(mSettings[settingName].Value, typeof(T));
        }

        /// <summary>
        /// Retrieves a setting from the config values.
        /// Takes a default fallback value, which is used if
        /// no setting is loaded
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="settingName"></param>
        /// <param name="defaultValue"></param>
        /// <returns></returns>
        public T Get<T>(string settingName, T defaultValue)
        {
            // A missing key returns the caller's default, but a present key is still converted
            // from its text and can throw.
            if (!mSettings.ContainsKey(settingName))
                return defaultValue;

            return (T)Convert.ChangeType(mSettings[settingName].Value, typeof(T));
        }

        /// <summary>
        /// Removes all settings
        /// </summary>
        public void Clear()
        {
            // Clears memory only: no event is raised, and the file is unchanged until the next
            // save.
            mSettings.Clear();
        }
        
        public bool HasSetting(string settingName)
        {
            return mSettings.ContainsKey(settingName);
        }

        public bool FirstRun
        {
            get { return mFirstRun; }
        }

        public event SettingChangedHandler SettingChanged
        {
            add { onSettingChanged += value; }
            remove { onSettingChanged -= value; }
        }
        #endregion

        #region Private Members

        /// <summary>
        /// Reads a document such as &lt;Settings&gt;&lt;Window Top="5"/&gt;&lt;/Settings&gt; into
        /// keys such as "Window:Top". ReadStartElement skips the XML declaration and throws unless
        /// the root is named Settings.
        /// </summary>
        private Dictionary<string, Setting> deserializeSettingsString(string data)
        {
            Dictionary<string, Setting> nameValues = new Dictionary<string, Setting>();

            using (MemoryStream stream = new MemoryStream(Encoding.UTF8.GetBytes(data)))
            {
                using (XmlTextReader xmlReader = new XmlTextReader(stream))
                {
                    xmlReader.DtdProcessing = DtdProcessing.Prohibit;
                    xmlReader.ReadStartElement(mainSettingsGroupName);

                    while (xmlReader.Read())
                    {
                        string elementName = String.Empty;
                        // Every element below the root is read, at any depth, and each of its
                        // attributes becomes one setting. An element without attributes adds
                        // nothing, and a repeated element and attribute pair keeps the later
                        // value.
                        if (xmlReader.NodeType == XmlNodeType.Element)
                        {
                            elementName = xmlReader.Name;
                            for (int i = 0; i < xmlReader.AttributeCount; i++)
                            {
                                xmlReader.MoveToAttribute(i);
                                string settingName = xmlReader.Name;
                                string settingValue = xmlReader.Value;
                                Setting setting = new Setting();
                                setting.Value = settingValue;
                                nameValues[elementName + ":" + settingName] = setting;
                            }
                        }
                    }
                }
            }
            return nameValues;
        }

        private void raiseEvent(string settingName)
        {
            // Call handlers
            if (onSettingChanged != null)
            {
                List<string> settingNames = new List<string>();
                settingNames.Add(settingName);
                onSettingChanged(this, settingNames);
            }
        }

        private string GetSerializedSettingsString(Dictionary<string, Setting> nameValues)
        {
            string outputXML = string.Empty;

            using (MemoryStream stream = new MemoryStream())
            {
                using (XmlTextWriter xmlWriter = new XmlTextWriter(stream, Encoding.UTF8))
                {
                    xmlWriter.Formatting = Formatting.Indented;
                    xmlWriter.WriteStartDocument();
                    xmlWriter.WriteStartElement(mainSettingsGroupName);

                    // The dictionary is walked in its enumeration order, and a new child element
                    // opens whenever a key's prefix differs from the previous key's. Keys that
                    // share a prefix but are not adjacent produce two elements with the same name,
                    // which still load back into the same keys.
                    string currentElementName = string.Empty;

                    foreach (KeyValuePair<string, Setting> setting in nameValues)
                    {
                        if (!setting.Value.Persist)
                            continue;

                        string[] elementAndName = setting.Key.Split(':');

                        // Should only have one ':' and thus two split strings
                        if (elementAndName.Length != 2)
                            throw new ArgumentException("Suspect key: " + setting + " caused an error");

                        string elementName = elementAndName[0];
                        string encodedName = elementAndName[1];

                        if (elementName != currentElementName)
                        {
                            if (currentElementName != string.Empty)
                                xmlWriter.WriteEndElement();

                            currentElementName = elementName;
                            xmlWriter.WriteStartElement(currentElementName);
                            xmlWriter.WriteAttributeString(encodedName, setting.Value.Value);
                        }
                        else
                        {
                            xmlWriter.WriteAttributeString(encodedName, setting.Value.Value);
                        }
                    }

                    // Closes the last child element, or the root when no setting was persisted;
                    // WriteEndDocument then closes whatever is still open.
                    xmlWriter.WriteEndElement();

                    xmlWriter.WriteEndDocument();
                    xmlWriter.Flush();

                    outputXML = Encoding.UTF8.GetString(stream.ToArray());
                }
            }
            return outputXML;
        }

        /// <summary>
        /// Represents a unique setting
        /// </summary>
        private sealed class Setting
        {
            /// <summary>
            /// Because Persist defaults to true, settings loaded from the file or added by
            /// SetIfNonexistent are written back on the next save.
            /// </summary>
            public string Value = string.Empty;
            public bool Persist = true;
        }

        #endregion
    }
}
