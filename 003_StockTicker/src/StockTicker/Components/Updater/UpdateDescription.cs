#region Using directives

using System;
using NLog;

using StockTicker;

#endregion

namespace StockTicker.Components.Updater
{
	/// <summary>
	/// A very simple class that holds the results of parsing an UpdateDescription.xml web file.
	/// </summary>
	public class UpdateDescription
	{
		/// <summary>
		/// Every property is left null until the parser finds its element, so a description may
		/// carry only some of these values.
		/// </summary>
		private string productName;
		public string ProductName
		{
			get { return productName; }
			set { productName = value; }
		}

		private Version productVersion;
		public Version ProductVersion
		{
			get { return productVersion; }
			set { productVersion = value; }
		}

		private string downloadURL;
		public string DownloadURL
		{
			get { return downloadURL; }
			set { downloadURL = value; }
		}

		private string changesUrl;
		public string ChangesUrl
		{
			get { return changesUrl; }
			set { changesUrl = value; }
		}

	}
}
