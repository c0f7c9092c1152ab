using System.Collections.Generic;
using System.Linq;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Characters;
using MK.Common;
using MK.Common.EventInput;
using MK.Managers;
using RALLARIO.Common.Define;
using RALLARIO.Common.Define.Content;

namespace MK.Items
{
	/// <summary>
	/// A shield whose damage clears every character on the map.
	/// </summary>
	public class SoakerHose : Shield
	{
		#region fields

		protected List<Vector2> trailPositions;
		protected int trailIndex;
		protected int tileSegmentIndex;
		protected List<Vector2> explodePositions;
		protected Vector2 _glideToPosition;
		protected Vector2 _originalPosition;
		protected Vector2 _lastTrailPosition;
		protected bool _canExplode;
		protected bool _canReclaim;
		#endregion

		#region ISaveable Members
		public override void Term()
		{
			base.Term();
		}

		public void StartGlide(GameTime gameTime, Vector2 position)
		{
			// A target of Vector2.Zero is what StopGlide leaves behind.
			_isGliding = true;
			_glideToPosition = position;
		}

		public void StopGlide(GameTime gameTime)
		{
			_isGliding = false; 
			_glideToPosition = Vector2.Zero;
		}

		/// <summary>
		/// Empty override, so the base handling of move-wait stops does not run for this item.
		/// </summary>
		public override void handleMoveWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
		{}



		/// <summary>
		/// The incoming amount is ignored. Each character gets its own remaining current health,
		/// negated: remaining 35 passes -35.
		/// </summary>
		public override void Damage(GameTime gameTime, int amount)
		{
			// Kill everything we can kill
			CharacterManager.Characters.ForEach(delegate(GameCharacter p)
			{
				p.Damage(gameTime, -1 * p.GetCharacterStatisticStatus(RALLARIO.Common.Define.Content.CharacterStatistic.CharacterStatisticType.Durability).RemainingValue);
			});
		}

		public override bool CanReclaim
		{
			get { return _canReclaim; }
		}

		#region ISaveable Members

		public override void Resume()
		{
			base.Resume();
		}


        /// <summary>
        /// Saves the current state into Xml
        /// </summary>
        /// <param name="xmlWriter">Represents a writer that provides fast, non-cached, forward-only way to generate Xml content</param>
        public override void Save(XmlWriter xmlWriter)
        {
            base.Save(xmlWriter);
        }

        /// <summary>
        /// Loads the previously saved state from Xml
        /// </summary>
        /// <param name="xmlReader">Represents a reader that provides fast, non-cached, forward-only access to Xml data</param>
        public override void Load(XmlReader xmlReader)
        {
            base.Load(xmlReader);
        }

 		#endregion
		#endregion
	}
}
