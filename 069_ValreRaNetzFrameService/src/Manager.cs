using System;
using System.Collections.Generic;
using System.ServiceProcess;

namespace ValreRa.NetzFrame.Service
{
    /// <summary>
    /// Services are collected through the AttachService callback by Open, then started together by
    /// Run.
    /// </summary>
    public static class Manager
    {
        #region Event definition

        /// <summary>
        /// The attach service event hander.
        /// </summary>
        /// <param name="num">
        /// The num.
        /// </param>
        /// <param name="service">
        /// The service.
        /// </param>
        [Serializable]
        public delegate void AttachServiceEventHander(ref byte num, out ServiceBase service);

        #endregion

        #region Events

        /// <summary>
        /// Attaches a service.
        /// </summary>
        public static event AttachServiceEventHander AttachService;
        #endregion

        #region Fields

        /// <summary>
        /// The service base list.
        /// </summary>
        private static readonly ServiceBases mServiceBases;

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes static members of the <see cref="Manager"/> class. 
        /// Constructor.
        /// </summary>
        static Manager()
        {
            // Initialize service base
            mServiceBases = new ServiceBases();
        }
        #endregion

        #region Open

        /// <summary>
        /// Opens the specified number.
        /// </summary>
        /// <param name="num">The number.</param>
        public static void Open(byte num)
        {
            // Count var
            for (byte count = 1; count < (num + 1); count++)
            {
                // Check if the event is free
                if (AttachService == null)

                    // Leave
                    return;

                // Go to the event
                ServiceBase serviceBase;
                // The counter goes by reference, so a handler that changes it changes which
                // numbers are asked for next; it runs from 1 to num inclusive, and with num 0 no
                // handler is called.
                AttachService(ref count, out serviceBase);

                // Add the service
                mServiceBases.Add(serviceBase);

                // Stop at the top of the byte range
                if (count == byte.MaxValue)
                    break;
            }
        }
        #endregion

        #region Run

        /// <summary>
        /// Runs this instance.
        /// </summary>
        public static void Run()
        {
            // Run all services
            ServiceBase.Run(mServiceBases.ToArray());
        }
        #endregion

        #region Debugg

        /// <summary>
        /// The debugg.
        /// </summary>
        public static void Debugg()
        {
            // Start debug
            Debug.Start();
        }
        #endregion

        #region ServiceBases

        /// <summary>
        /// The service bases.
        /// </summary>
        private class ServiceBases : List<ServiceBase>
        {

        }
        #endregion
    }
}
