using System;
using IxroVex.SystemPTX;
using IxroVex.Utility;

namespace IxroVex.Power
{
	/// <summary>
	/// Summary description for BatteryStatusEventArgs.
	/// </summary>
	public class BatteryStatusEventArgs : EventArgs
	{
        private BatteryStatusValues _lastStatus;
        private BatteryStatusValues _currentStatus;

		/// <summary>
		/// Class constructor which initializes the instance properties of the class with the specified parameters.
		/// </summary>
		/// <param name="lastStatus">The previous battery status.</param>
		/// <param name="currentStatus">The current battery status.</param>
		internal BatteryStatusEventArgs( BatteryStatusValues lastStatus, BatteryStatusValues currentStatus )
		{
			_lastStatus = lastStatus;
			_currentStatus = currentStatus;
		}

		/// <summary>
		/// Gets the previous battery status.
		/// </summary>
		/// <value>The previous battery status.</value>
		public BatteryStatusValues LastStatus
		{
			// The result of SystemInformation.IsIxroVex is discarded before the stored status is
			// returned.
			get
			{
				SystemInformation.IsIxroVex();
                return _lastStatus;
			}
		}

		/// <summary>
		/// Gets the current battery status.
		/// </summary>
		/// <value>The current battery status.</value>
		public BatteryStatusValues CurrentStatus
		{
			get
			{
				SystemInformation.IsIxroVex();
                return _currentStatus;
			}
		}
	}
}
