/*
 * A game item that a SourceTap can tap, and that reports the remaining value of its Energy
 * statistic. Tapping stores the tap and clears the leaking flag. Untapping only drops the tap, so
 * IsTapped follows whether a tap is held while IsLeaking keeps its last value.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Characters;
using MK.Common;
using MK.Managers;
using RALLARIO.Common.Define;
using RALLARIO.Common.Define.Content;

namespace MK.Items
{
	public class TowerSource : GameItem
	{
		protected static string COUNTER_NAME_CYCLE_WAIT = "CYCLE_WAIT";
		protected bool _isLeaking;

		/// <summary>
		/// Flags whether the source view should show as being 'full' or 'low'.
		/// </summary>
		public bool IsLowLevel;

        /// <summary>
        /// Cycle time defaults to 1000 in both constructors; the parameterless constructor relies
        /// on this initializer alone.
        /// </summary>
        protected int _cycleTime = 1000;

		protected SourceTap _tap;

		protected List<SourceContainer> containers;

        public bool CanTap = true;

        public TowerSource()
        {
        }

		public TowerSource(BaseItem baseItem)
			: base(baseItem)
		{
			_cycleTime = 1000;
            CanTap = true;
			// Also assigns baseItem to the inherited item field.
			item = baseItem;
		}

		#region Game Logic

		public bool IsLeaking
		{
			get { return _isLeaking; }
		}

		/// <summary>
		/// The remaining value of the Energy statistic.
		/// </summary>
		public int EnergyLevel
		{
			get { return GetCurrentStatisticRemainingValue(ItemStatistic.ItemStatisticType.Energy); }
		}

		public bool IsTapped
		{
			// True only while a tap is held; UnTap sets it back to false.
			get { return _tap != null; }
		}

		public virtual void Tap(GameTime gameTime, SourceTap tap)
		{
			_tap = tap;
			_isLeaking = false;
		}

		public virtual void UnTap(GameTime gameTime)
		{
			_tap = null;
		}

		protected virtual List<SourceContainer> Containers
		{
			get { return containers; }
			set { containers = value; }
		}



		public override void Save(XmlWriter xmlWriter)
		{
			base.Save(xmlWriter);
		}

		public override void Load(XmlReader xmlReader)
		{
			base.Load(xmlReader);
		}

		#endregion
	}
}
