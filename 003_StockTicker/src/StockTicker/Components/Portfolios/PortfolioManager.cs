/*
 * Keeps an in-memory list of portfolios with one of them marked active, stores the list in a
 * storage file, and tells subscribers when it changes. The constructor seeds a default portfolio.
 * Load swaps in the deserialized list and restores the active portfolio from the id saved in it.
 * Add, Remove, SetActive and SetPortfolios check their arguments first, then raise
 * OnPortfoliosChanged through fireEvent with an EventType. Save copies the active portfolio's id
 * into the list before serializing it, and Dispose calls Save while settings is still set.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.IO;
using NLog;
using StockTicker.Utility;
using StockTicker.Components.Notification;

namespace StockTicker.Components.Portfolios
{
    /// <summary>
    /// Shares PortfolioManager's state with callers through GetActive, GetAt, GetCount and
    /// GetEnumerator, which return the stored objects.
    /// </summary>
    public class PortfolioManager : IComponent, IDisposable
    {
        /// <summary>
        /// Load checks for this name joined to Storage.GetStoragePath(), but Storage.LoadFromFile
        /// and SaveToFile receive only the bare name.
        /// </summary>
        private static readonly string PORTFOLIO_STORE_FILE = "Portfolios.dat";
        private static readonly string PORTFOLIO_DEFAULT_NAME = "My First Portfolio";

        private static Logger logger = LogManager.GetCurrentClassLogger();

        private Settings settings;
        private Notifier notifier;
        private PortfolioList portfolios = new PortfolioList();
        /// <summary>
        /// Backing delegate for the custom event accessors below; fireEvent invokes it directly.
        /// </summary>
        private OnPortfoliosChangedHandler handler = null;
        private Portfolio active = null;

        public event OnPortfoliosChangedHandler OnPortfoliosChanged
        {
            // Synchronized locks the instance while combining delegates, so concurrent subscribe
            // and unsubscribe calls each see the other's result.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add 
            {
                handler += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                handler -= value;
            }
        }

        public class PortfoliosChangedEventArgs : EventArgs
        {
            public EventType Type;

            public PortfoliosChangedEventArgs(EventType type) 
            {
                Type = type;
            }
        }

        public enum EventType
        {
            Add,
            Remove,
            Change
        }

        public delegate void OnPortfoliosChangedHandler(object sender, PortfoliosChangedEventArgs args);

        public PortfolioManager(Settings settings, Notifier notifier)
        {
            this.settings = settings;
            this.notifier = notifier;

            // Make a portfolio by default, at least one is required
            this.portfolios.Add(new Portfolio(PORTFOLIO_DEFAULT_NAME));
            // The manager starts with a usable active portfolio even if Load is never called or
            // finds no file.
            this.active = this.portfolios[0];
        }

        public void Load()
        {
            // With no store file, the default portfolio from the constructor stays in place.
            if (!File.Exists(Storage.GetStoragePath() + Path.DirectorySeparatorChar + PORTFOLIO_STORE_FILE))
            {
                logger.Warn("No " + PORTFOLIO_STORE_FILE + ". Skipping portfolios load.");
                return;
            }

            logger.Info("Loading portfolios");
            try
            {
                string xml = Storage.LoadFromFile(PORTFOLIO_STORE_FILE);
                // Replaces the whole list. If deserialization throws, the previous list, such as
                // the constructor's default, is kept.
                this.portfolios = new PortfolioSerializer().DeserializePortfolioList(xml);
                // FindPortfolioById returns null when no portfolio carries the stored id.
                this.active = FindPortfolioById(this.portfolios.ActivePortfolio);
                logger.Info("Loaded " + this.portfolios.Count);
            }
            catch (Exception e)
            {
                logger.ErrorException("Error loading portfolios", e);
                // Besides logging, the failure is reported to the user through the notifier.
                this.notifier.FireNotification(this, "Error loading portfolios");
            }

            // For example, a file that deserializes to an empty list gives Count 0, so a new
            // default portfolio is added and made active.
            if (this.portfolios.Count == 0)
            {
                // Need at least one portfolio, in case of error or corruption
                this.portfolios.Add(new Portfolio(PORTFOLIO_DEFAULT_NAME));
                this.active = this.portfolios[0];
            }
        }

        public void Save()
        {
            logger.Info("Saving portfolios");
            try
            {
                // Writes the active id into the list so the next Load can find the same portfolio
                // by id.
                this.portfolios.ActivePortfolio = this.active.Id;
                string xml = new PortfolioSerializer().SerializePortfolioList(this.portfolios);
                Storage.SaveToFile(xml, PORTFOLIO_STORE_FILE);
                logger.Info("Portfolios savesd");
            }
            catch (Exception e)
            {
                logger.ErrorException("Error saving Portfolios", e);
            }
        }

        public void Add(Portfolio portfolio)
        {
            if (portfolio == null)
                throw new ArgumentNullException("Portfolio can't be null");
            // A portfolio already in the list, as judged by PortfolioList.Contains, is rejected,
            // and no event fires.
            if (this.portfolios.Contains(portfolio))
                throw new ArgumentException("Portfolio already exists");
            this.portfolios.Add(portfolio);
            fireEvent(EventType.Add);
        }

        public void Remove(Portfolio portfolio)
        {
            if (portfolio == null)
                throw new ArgumentNullException("Portfolio can't be null");
            if (!this.portfolios.Contains(portfolio))
                throw new ArgumentException("Portfolio doesn't exist");
            // Refuses to remove the last portfolio, so portfolios[0] below always exists after the
            // removal.
            if (this.portfolios.Count == 1)
                throw new ArgumentException("Can't remove all portfolios");

            // For example, with list [A, B, C] and B active, removing B leaves [A, C] and makes A
            // active. Removing C leaves B active.
            this.portfolios.Remove(portfolio);
            // If the current in use is the one removed it, switch to the first one in the remaining list
            if (this.active == portfolio)
                this.active = this.portfolios[0];
            fireEvent(EventType.Remove);
        }

        public bool Contains(Portfolio portfolio)
        {
            if (portfolio == null)
                throw new ArgumentNullException("Portfolio can't be null");
            return this.portfolios.Contains(portfolio);
        }

        /// <summary>
        /// Set the portfolio currently "active", this is the one shown in the grid control.
        /// Once changed, an event will be fired and listeners should requery.
        /// </summary>
        /// <param name="portfolio"></param>
        public void SetActive(Portfolio portfolio)
        {
            if (portfolio == null)
                throw new ArgumentNullException("Portfolio can't be null");
            // Only a portfolio already in the list can become active.
            if (!this.portfolios.Contains(portfolio))
                throw new ArgumentException("Portfolio to activate doesn't exist");
            logger.Info("Switching to " + portfolio.Name);
            this.active = portfolio;
            fireEvent(EventType.Change);
        }

        public Portfolio GetActive()
        {
            return this.active;
        }

        public IEnumerator<Portfolio> GetEnumerator()
        {
            return this.portfolios.GetEnumerator();
        }

        public int GetCount()
        {
            return this.portfolios.Count;
        }

        public Portfolio GetAt(int index)
        {
            // For example, with 3 portfolios the valid indexes are 0 to 2, and 3 or -1 throws.
            if (index < 0 || index >= this.portfolios.Count)
                throw new ArgumentOutOfRangeException();
            return this.portfolios[index];
        }

        public void SetPortfolios(PortfolioList portfolios, Portfolio activePortfolio)
        {
            if (portfolios == null)
                throw new ArgumentNullException("Test for null portfolios");
            if (portfolios.Count == 0)
                throw new ArgumentException("Test for null portfolios");
            if (activePortfolio == null)
                throw new ArgumentNullException("Active portfolio can't be null");
            // The new active portfolio must belong to the new list, so active never points outside
            // it.
            if (!portfolios.Contains(activePortfolio))
                throw new ArgumentOutOfRangeException("Active portfolio can't be null");

            logger.Info("Setting " + portfolios.Count + " portfolios with active " + activePortfolio.Name);
            // Keeps the caller's list object itself, so later changes the caller makes to it show
            // up here without raising an event.
            this.portfolios = portfolios;
            this.active = activePortfolio;
            // Always fires Change, even when the new list has a different number of portfolios.
            fireEvent(EventType.Change);
        }

        private Portfolio FindPortfolioById(int id)
        {
            foreach (Portfolio portfolio in this.portfolios)
            {
                // Returns the first portfolio with a matching Id.
                if (portfolio.Id == id)
                    return portfolio;
            }
            return null;
        }

        /// <summary>
        /// Does nothing when there are no subscribers. Otherwise each handler runs on the calling
        /// thread before the mutator returns.
        /// </summary>
        private void fireEvent(EventType type)
        {
            if (this.handler != null)
            {
                PortfoliosChangedEventArgs args = new PortfoliosChangedEventArgs(type);
                this.handler(this, args);
            }
        }

        #region IComponent Members

        public void Dispose()
        {
            Dispose(true);
            // Cleanup already happened here, so the finalizer does not need to run.
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Setting settings to null afterwards makes a repeated Dispose skip Save.
                if (this.settings != null)
                {
                    Save();
                    this.settings = null;
                }
            }
        }

        #endregion
    }

}
