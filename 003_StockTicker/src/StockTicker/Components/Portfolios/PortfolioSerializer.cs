/*
 * Converts a PortfolioList to and from an indented UTF-8 XML string holding each portfolio's name,
 * id and stocks, and each stock's exchange, symbol, shares, prices and note. The writer puts a
 * count before each repeated group: the list size before the portfolios, and the stock count
 * before each portfolio's stocks. The reader uses those counts to decide how many groups to read.
 * The reader walks the elements strictly in the order the writer emits them, so any element added,
 * removed or reordered in one method must change the same way in the other.
 */
#region

using System;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;
using StockTicker.Utility;

#endregion

namespace StockTicker.Components.Portfolios
{
    public class PortfolioSerializer
    {
        /// <summary>
        /// Element names shared by both methods; most are matched exactly on reading, so changing
        /// one makes previously saved data fail to load.
        /// </summary>
        private static readonly string PORTFOLIO_LIST = "portfolio_list";
        private static readonly string PORTFOLIO_LIST_SIZE = "portfolio_list_size";
        private static readonly string ACTIVE_PORTFOLIO = "active_portfolio";
        private static readonly string PORTFOLIO = "portfolio";
        private static readonly string PORTFOLIO_NAME = "portfolio_name";
        private static readonly string PORTFOLIO_ID = "portfolio_id";
        private static readonly string NUMBER_OF_STOCKS = "portfolio_stock_number";
        private static readonly string STOCK = "stock";
        private static readonly string EXCHANGE = "exchange";
        private static readonly string SYMBOL = "symbol";
        private static readonly string SHARES = "shares";
        private static readonly string PURCHASE_PRICE = "purchase_price";
        private static readonly string COMMISION = "commision";
        private static readonly string NOTE = "note";

        /// <summary>
        /// Returns the XML text and throws ArgumentNullException for a null list; an empty list
        /// still yields a document with size 0 and the active portfolio value.
        /// </summary>
        public string SerializePortfolioList(PortfolioList portfolioList)
        {
            if (portfolioList == null)
                throw new ArgumentNullException("The portfolio list can not be null");

            string xmlData = string.Empty;

            using (MemoryStream memoryStream = new MemoryStream())
            {
                using (XmlTextWriter writer = new XmlTextWriter(memoryStream, Encoding.UTF8))
                {
                    writer.Formatting = Formatting.Indented;
                    writer.WriteStartDocument();

                    writer.WriteStartElement(PORTFOLIO_LIST);
                    // This count tells the reader how many portfolio elements follow: for two
                    // portfolios it writes 2 and the reader loops twice.
                    writer.WriteElementString(PORTFOLIO_LIST_SIZE, portfolioList.Count.ToString());
                    writer.WriteElementString(ACTIVE_PORTFOLIO, portfolioList.ActivePortfolio.ToString());

                    foreach (Portfolio portfolio in portfolioList)
                    {
                        writer.WriteStartElement(PORTFOLIO);
                        writer.WriteElementString(PORTFOLIO_NAME, portfolio.Name);
                        writer.WriteElementString(PORTFOLIO_ID, portfolio.Id.ToString());
                        // Written even when zero, because the reader always reads this element and
                        // then expects exactly that many stock elements.
                        writer.WriteElementString(NUMBER_OF_STOCKS, portfolio.Stocks.Count.ToString());

                        if (portfolio.Stocks.Count > 0)
                        {
                            foreach (Stock stock in portfolio.Stocks)
                            {
                                writer.WriteStartElement(STOCK);
                                writer.WriteElementString(EXCHANGE, stock.Exchange.ToString());
                                writer.WriteElementString(SYMBOL, stock.Symbol);
                                writer.WriteElementString(SHARES, stock.NumberOfShares.ToString());
                                // Prices are written and read with the invariant culture, so a
                                // file reads the same under any regional number format.
                                writer.WriteElementString(PURCHASE_PRICE, stock.PurchasePrice.ToString(CultureInfo.InvariantCulture));
                                writer.WriteElementString(COMMISION, stock.Commision.ToString(CultureInfo.InvariantCulture));
                                writer.WriteElementString(NOTE, stock.Note.ToString());
                                writer.WriteEndElement();
                            }
                        }

                        writer.WriteEndElement();
                    }

                    writer.WriteEndElement();
                    writer.WriteEndDocument();
                    // Pushes buffered output into the stream before ToArray copies its bytes;
                    // without it the copied text could be cut short.
                    writer.Flush();

                    xmlData = Encoding.UTF8.GetString(memoryStream.ToArray());
                }
            }
            return xmlData;
        }

        /// <summary>
        /// Rebuilds a PortfolioList from text made by SerializePortfolioList. Null throws and an
        /// empty string gives an empty list. Malformed or reordered XML surfaces as an exception
        /// from the reader, Convert or Enum.Parse rather than as a partly filled list.
        /// </summary>
        public PortfolioList DeserializePortfolioList(string data)
        {
            PortfolioList newList = new PortfolioList();

            if (data == null)
                throw new ArgumentNullException("The portfolio list data can not be null");

            if (data == string.Empty)
                return newList;

            using (MemoryStream memoryStream = new MemoryStream(Encoding.UTF8.GetBytes(data)))
            {
                using (XmlTextReader reader = new XmlTextReader(memoryStream))
                {
                    // With no resolver, the reader fetches no external DTDs or entities that the
                    // data refers to.
                    reader.XmlResolver = null;

                    reader.ReadStartElement(PORTFOLIO_LIST);
                    // These two reads take the next elements without checking their names, so they
                    // rely on the size coming first and the active portfolio second.
                    int listSize = Convert.ToInt32(reader.ReadElementString());
                    newList.ActivePortfolio = Convert.ToInt32(reader.ReadElementString());

                    for (int i = 0; i < listSize; i++)
                    {
                        reader.ReadStartElement(PORTFOLIO);
                        Portfolio newPortfolio = new Portfolio();
                        newPortfolio.Name = reader.ReadElementString(PORTFOLIO_NAME);
                        newPortfolio.Id = Convert.ToInt32(reader.ReadElementString(PORTFOLIO_ID));

                        int numberOfStocks = Convert.ToInt32(reader.ReadElementString(NUMBER_OF_STOCKS));

                        if (numberOfStocks > 0)
                        {
                            for (int j = 0; j < numberOfStocks; j++)
                            {
                                reader.ReadStartElement(STOCK);
                                // The exchange is stored as the enum member name, so renaming an
                                // Exchange member stops saved files from loading.
                                Exchange exchange = (Exchange)Enum.Parse(typeof(Exchange), reader.ReadElementString(EXCHANGE));
                                string symbol = reader.ReadElementString(SYMBOL);
                                int shares = Convert.ToInt32(reader.ReadElementString(SHARES));
                                double purchasePrice = Convert.ToDouble(reader.ReadElementString(PURCHASE_PRICE), CultureInfo.InvariantCulture);
                                double commision = Convert.ToDouble(reader.ReadElementString(COMMISION), CultureInfo.InvariantCulture);
                                string note = string.Empty;

                                // If reading the note throws an XmlException, the stock is still
                                // added with an empty note.
                                try
                                {
                                    note = reader.ReadElementString(NOTE);
                                }
                                catch (XmlException)
                                {
                                }
                                newPortfolio.Stocks.Add(new Stock(symbol, exchange, shares, purchasePrice, commision, note));
                                // Closing the stock, then the portfolio, then the list element
                                // fails with an XmlException if an unexpected element is left
                                // before the closing tag.
                                reader.ReadEndElement();
                            }
                        }
                        reader.ReadEndElement();
                        newList.Add(newPortfolio);
                    }

                    reader.ReadEndElement();
                }
            }
            return newList;
        }
    }
}
