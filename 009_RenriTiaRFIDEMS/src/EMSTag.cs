/*
 * Shared base for EMS tags that holds timeout and delay bounds, exposed read-only, and a settable
 * EAS mode flag that defaults to off.
 */
namespace RenriTia.RFID.EMS {
	using System;

	[Serializable]
	public abstract class EMSTag : RFIDTag {
		private bool easMode = false;
		/// <summary>
		/// These bounds are never reassigned in this class, so every EMS subtype reports the same
		/// ranges.
		/// </summary>
		private int minTimeout = 30;
		private int maxTimeout = 65534;
		private int minDelay = 0;
		private int maxDelay = 60;

		public int MinTimeout {
			get { return minTimeout; }
		}

		public int MaxTimeout {
			get { return maxTimeout; }
		}

		public int MinDelay {
			get { return minDelay; }
		}

		public int MaxDelay {
			get { return maxDelay; }
		}

		public bool EASMode {
			get { return easMode; }
			set { easMode = value; }
		}

		public EMSTag() {

		}

		public override string ToString() {
			// The PrintTagData output follows the base class text.
			return base.ToString() + PrintTagData();
		}
	}
}
