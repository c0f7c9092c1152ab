using System.IO;
using System.Xml;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

using RALLARIO.Common.Define.Content;

using MK.Common;
using MK.Managers;
using MK.Views;

using MK.Characters;
using MK.Storage;

namespace MK.Items
{
    /// <summary>
    /// PortalItem - Portal to provide passage between points in the same map or two 
    /// maps that have a matching pair of PortalItems
    /// 
    /// Portals allow travelers to choose their exit point;
    /// Paired Portals automatically exit the traveler at the matching portal
    /// </summary>
    public class PortalItem : GameItem
    {
        /// <summary>
        /// Value 1 plays the Forward animation; any other value plays Backward.
        /// </summary>
        protected int endPoint;
        protected PortalItem companion;
        public PortalItem Companion { get { return companion; } }
        /// <summary>
        /// Only the id is kept on load, because the companion object may not exist yet.
        /// LinkCompanion resolves it later.
        /// </summary>
        private int companionId;

        /// <summary>
        /// Portal
        /// </summary>
        public PortalItem() : base() { }

        /// <summary>
        /// SetCompanion
        /// </summary>
        /// <param name="companion"></param>
        public void SetCompanion(PortalItem companion)
        {
            this.companion = companion;
        }

        /// <summary>
        /// Init
        /// </summary>
        public override void Init()
        {
            base.Init();
            // Assumes usingSprite has been set; if it is null, the PlayAnimation call throws.
            drawSprite = usingSprite;
            if (endPoint == 1)
            {
                drawSprite.PlayAnimation("Forward");
            }
            else
            {
                drawSprite.PlayAnimation("Backward");
            }
        }

        /// <summary>
        /// Term
        /// </summary>
        public override void Term()
        {
            base.Term();
        }

        /// <summary>
        /// Update
        /// </summary>
        /// <param name="gameTime"></param>
        public override void Update(GameTime gameTime)
        {
            base.Update(gameTime);
        }

        /// <summary>
        /// CanMoveHere
        /// </summary>
        /// <param name="map"></param>
        /// <param name="fromPosition"></param>
        /// <param name="toPosition"></param>
        /// <param name="character"></param>
        /// <returns></returns>
        public override bool CanMoveHere(Map map, Point fromPosition, Point toPosition, GameCharacter character)
        {
            // Any character can always enter from any position.
            return true;
        }

        /// <summary>
        /// Load
        /// </summary>
        /// <param name="reader"></param>
        public override void Load(BinaryReader reader)
        {
            base.Load(reader);
            endPoint = reader.ReadInt32();
            // A boolean flag comes before the optional id. When the flag is false, companionId
            // keeps its previous value, which is 0 for a new object.
            if (reader.ReadBoolean())
            {
                companionId = reader.ReadInt32();
            }
        }

        /// <summary>
        /// Save
        /// </summary>
        /// <param name="writer"></param>
        public override void Save(BinaryWriter writer)
        {
            base.Save(writer);
            writer.Write(endPoint);
            if (companion == null)
            {
                writer.Write(false); 
            }
            else 
            { 
                writer.Write(true);
                // The companion is saved by Id, so ids must stay stable across a save and load for
                // the pair to relink.
                writer.Write(companion.Id);
            }
        }

        /// <summary>
        /// Save to xml format
        /// </summary>
        /// <param name="xmlWriter"></param>
        public override void Save(XmlWriter xmlWriter)
        {
            base.Save(xmlWriter);
        }

        public override void Load(XmlReader xmlReader)
        {
            base.Load(xmlReader);
        }

        /// <summary>
        /// After a Load: links the companion saved by id among the active portals.
        /// </summary>
        public override void Resume()
        {
            base.Resume();
            if (companionId != 0)
            {
                foreach (PortalItem portal in TowerManager.ActivePortals)
                {
                    LinkCompanion(portal);
                }
            }
        }

        /// <summary>
        /// Call it with each candidate portal after loading; it links only the one whose Id
        /// matches.
        /// </summary>
        private void LinkCompanion(PortalItem portal)
        {
            if (portal.Id == companionId)
            {
                companion = portal;
            }
        }
    }
}
