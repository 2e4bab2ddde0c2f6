/*
 * Adds an ADS client on top of TcAdsClientBase that passes its network id and port to the base
 * constructors and leaves connecting to the base class. Its only own state is a flag that makes
 * disposal run once.
 */
using System.ServiceProcess;
using TwinCAT.Ads;

namespace HMI.Core.AdsConnectivity
{
    public class TcAdsNcClient : TcAdsClientBase
    {
        #region region private memter and consturctors
        private bool disposed;

        public TcAdsNcClient() { CreateObjects(); }
        public TcAdsNcClient(string netID) : base(netID) { CreateObjects(); }
        public TcAdsNcClient(int adsPortNo) : base(adsPortNo) { CreateObjects(); }
        public TcAdsNcClient(string netID, int adsPortNo) : base(netID, adsPortNo) { CreateObjects(); }
        public TcAdsNcClient(AmsNetId netID, int adsPortNo) : base(netID, adsPortNo) { CreateObjects(); }

        private void CreateObjects()
        {
        }

        ~TcAdsNcClient()
        {
            Dispose(false);
        }

        /// <summary>
        /// Only an explicit Dispose call forwards to the base class. The finalizer path just sets
        /// the flag, and any later call does nothing.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (!disposed)
            {
                if (disposing)
                {
                    base.Dispose(true);
                }

                disposed = true;
            }
        }
        #endregion region private memter and consturctors

        #region public functions
        protected override bool OnConnect()
        {
            return base.OnConnect();
        }
        #endregion public functions
    }
}
