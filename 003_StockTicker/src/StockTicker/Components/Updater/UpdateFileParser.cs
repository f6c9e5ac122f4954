#region Using directives

using System;
using System.IO;
using System.Text;
using System.Xml;

using NLog;
using StockTicker.Utility;

#endregion

namespace StockTicker.Components.Updater
{
	/// <summary>
	/// This class parses an update file, which is in the following format.
	/// It can parse multiple updates.
	/// 
	/// &lt;UpdateFiles&gt;
	///		&lt;UpdateFile ProductName="Ticker"&gt;
	///			&lt;ChangesURL&gt;...&lt;/ChangesURL&gt;
	///			&lt;ProductVersion&gt;1.2.4.0&lt;/ProductVersion&gt;
	///			&lt;DownloadURL&gt;...&lt;/DownloadURL&gt;
	///		&lt;/UpdateFile&gt;
	/// &lt;/UpdateFiles&gt;
	/// </summary>
	public class UpdateFileParser
	{
		private static readonly Logger log = LogManager.GetCurrentClassLogger();
		private string updateFileContents;

		/// <summary>
		/// Creates a new UpdateFileParser that can parse a given UpdateDescription.xml file.
		/// </summary>
		/// <param name="updateFileContents">The contents of the update file.</param>
		public UpdateFileParser(string updateFileContents)
		{
			this.updateFileContents = updateFileContents;
		}

		/// <summary>
		/// Parses the updater file, if it is well-formed, and returns updater instances for each
		/// file.
		/// </summary>
		/// <returns></returns>
		public System.Collections.Generic.List<UpdateDescription> Parse()
		{

			var updates = new System.Collections.Generic.List<UpdateDescription>();

			if (updateFileContents == null || updateFileContents.Length == 0)
				return updates;

			try
			{
				using (var stream = new MemoryStream(Encoding.UTF8.GetBytes(updateFileContents)))
				{
					using (var reader = new XmlTextReader(stream))
					{
						// Clearing the resolver stops the reader from fetching external DTDs or
						// entities named in the downloaded file.
						reader.XmlResolver = null;

						// The root must be UpdateFiles; any other root throws, which is caught
						// below and gives an empty list. The reader stays on the root, so the
						// loop's first Read reaches its first child.
						if (!reader.IsStartElement("UpdateFiles"))
							throw new XmlException("The update file's root is not UpdateFiles.");

						while (reader.Read())
						{
							// A self-closing element holds no update.
							if (reader.NodeType == XmlNodeType.Element && !reader.IsEmptyElement)
							{
								UpdateDescription update = new UpdateDescription();
								// The product name is read as the first attribute by position, not
								// by name, so attribute order in the file matters.
								update.ProductName = reader.GetAttribute(0);

								// each update file contains 3 items: 
								//   ChangesURL, ProductVersion and DownloadURL
								// The end of the file also ends the update.
								while ((reader.NodeType != XmlNodeType.EndElement || reader.Name != "UpdateFile") && reader.Read())
								{
									if (reader.NodeType == XmlNodeType.Element)
									{
										if (reader.Name == "ProductVersion")
										{
											reader.Read();
											// A malformed version string throws here and ends the
											// whole parse, keeping only the updates added before
											// it.
											update.ProductVersion = new Version(reader.Value);
										}
										else if (reader.Name == "DownloadURL")
										{
											reader.Read();
											update.DownloadURL = reader.Value;
										}
										else if (reader.Name == "ChangesURL")
										{
											reader.Read();
											update.ChangesUrl = reader.Value;
										}
									}
								}

								updates.Add(update);
							}
						}
					}
				}
			}
			catch (Exception e)
			{
				// Any failure is logged and whatever updates were already collected are still
				// returned.
				log.WarnException("Unable to parse the update description file.", e);
			}

			return updates;
		}
	}
}
