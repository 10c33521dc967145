using IxroVex.SystemPTX;
using IxroVex.Utility;
using System;

namespace IxroVex.Peripherals
{
	/// <summary>
	/// Data passed to event handler.
	/// </summary>
	public class PeripheralsEventArgs : EventArgs
	{
		private string peripheralName;

		/// <summary>
		/// Gets / sets the name of the peripheral.
		/// </summary>
		public string peripheralValue
		{
			// The result of SystemInformation.IsIxroVex is discarded; the call runs before every
			// read and write of the name.
			get
			{
				SystemInformation.IsIxroVex();
				return peripheralName;
			}
			set
			{
				SystemInformation.IsIxroVex();
				peripheralName = value;
			}
		}
	}
}
