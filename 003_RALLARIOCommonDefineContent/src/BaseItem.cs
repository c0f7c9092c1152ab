/*
 * Describes a game item as loadable content: its text, ordinal, type and usage, size and bounding
 * rectangles, audio cue names, and icon and sprite assets. The statistic and attribute lists are
 * not stored on the item. Those properties forward to the attached Definition, which both
 * serializers skip, so a Definition must be assigned before any of them or their Get methods are
 * used. Each Get method scans its list and returns the last entry matching the type, or null; the
 * modifier lookups then return a value generated from that entry. DrawIcon and DrawDescription
 * render through a SpriteBatch, and Term drops graphics references and the definition.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using System.Xml.Serialization;

namespace RALLARIO.Common.Define.Content
{
    public class BaseItem : ContentObject
    {
        private string name;
        [XmlElement("Name")]
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        private string description;
        [XmlElement("Description")]
        public string Description
        {
            get { return description; }
            set { description = value; }
        }

        private string specialDescription;
        [XmlElement("SpecialDescription")]
        [ContentSerializer(Optional = true)]
        public string SpecialDescription
        {
            get { return specialDescription; }
            set { specialDescription = value; }
        }
        /// <summary>
        /// The base implementation returns an empty string, and derived items can override it to
        /// supply their own text.
        /// </summary>
        public virtual string GetItemText()
        {
            return string.Empty;            
        }

        /// <summary>
        /// Both serializers skip the definition, so after loading it stays null until a caller
        /// assigns it. Every statistic and attribute member below reads through it.
        /// </summary>
        private ItemDefinition definition;
        [ContentSerializerIgnore]
        [XmlIgnore]
        public ItemDefinition Definition
        {
            get { return definition; }
            set { definition = value; }
        }

        /// <summary>
        /// Defaults to 0 and is optional in content, so every item that omits it shares that value.
        /// </summary>
        private int ordinal = 0;
        [ContentSerializer(Optional = true)]
        [XmlElement("Ordinal")]
        public int Ordinal
        {
            get { return ordinal; }
            set { ordinal = value; }
        }

        /// <summary>
        /// Members before Special are numbered 0 through 30 in declaration order. Inserting one
        /// shifts the numeric value of every member after it, while Special stays fixed at 99.
        /// </summary>
        public enum ItemType
        {
            None,
            Weapon,
            Magic,
            Lure,
            Distract,
            Interfere,
            Block,
            Cure,
            Behavior,
            Knowledge,
            Recognition,
            Achievement,
            Notice,
            Target,
            Damage,
            Fix,
            Unlockable,
            Tap,
            Source,
            Container,
            Slot,
            Projectile,
            Reclaimer,
            Claim,
            Capture,
            Mix,
            Enhancer,
            Transport,
            Wind,
            Portal,
            Award,
            Special = 99
        }

        private ItemType typeOfItem;
        [XmlElement("TypeOfItem")]
        [ContentSerializer(Optional = true)]
        public ItemType TypeOfItem
        {
            get { return typeOfItem; }
            set { typeOfItem = value; }
        }

        public enum ItemUsage
        {
            Anytime,
            GamePlay,
            Encounter,
            Collectable,
            Training
        }

        private ItemUsage usage;
        [ContentSerializer(Optional = true)]
        [XmlElement("Usage")]
        public ItemUsage Usage
        {
            get { return usage; }
            set { usage = value; }
        }

        /// <summary>
        /// When content leaves them out, Height defaults to 1 and the two rectangles default to
        /// Rectangle.Empty. All three are virtual, so derived items can override them.
        /// </summary>
        protected int height = 1;
        [ContentSerializer(Optional = true)]
        public virtual int Height
        {
            get { return height; }
            set { height = value; }
        }
        protected Rectangle bounding = Rectangle.Empty;
        [ContentSerializer(Optional = true)]
        public virtual Rectangle Bounding
        {
            get { return bounding; }
            set { bounding = value; }
        }
        protected Rectangle impactBounding = Rectangle.Empty;
        [ContentSerializer(Optional = true)]
        public virtual Rectangle ImpactBounding
        {
            get { return impactBounding; }
            set { impactBounding = value; }
        }

        /// <summary>
        /// Forwards to Definition and keeps no local copy. Getting or setting throws
        /// NullReferenceException while Definition is null, and a set replaces the list inside the
        /// definition for anything else holding that same definition.
        /// </summary>
        [XmlIgnore]
        [ContentSerializerIgnore]
        public List<ItemAttributeRange> ItemAttributes
        {
            get { return Definition.ItemAttributes; }
            set { Definition.ItemAttributes = value; }
        }
        /// <summary>
        /// ForEach visits every entry without stopping, so when several entries share the type, the
        /// last one wins. Returns null when none matches or the list is empty.
        /// </summary>
        public ItemAttributeRange GetItemAttribute(ItemAttribute.ItemAttributeType type)
        {
            ItemAttributeRange attribute = null;
            Definition.ItemAttributes.ForEach(delegate(ItemAttributeRange item)
            {
                if (item.AttributeType == type)
                    attribute = item;
            });
            return attribute;
        }

        [ContentSerializerIgnore]
        [XmlIgnore]
        public List<ItemStatisticRange> ItemStatistics
        {
            get { return Definition.ItemStatistics; }
            set { Definition.ItemStatistics = value; }
        }
        /// <summary>
        /// Matches on the nested Statistic's type rather than on a member of the range itself. As
        /// with GetItemAttribute, the last match is kept, and null is returned when none matches.
        /// </summary>
        public ItemStatisticRange GetItemStatistic(ItemStatistic.ItemStatisticType type)
        {
            ItemStatisticRange range = null;
            Definition.ItemStatistics.ForEach(delegate(ItemStatisticRange item)
            {
                if (item.Statistic.StatisticType == type)
                    range = item;
            });
            return range;
        }

        [ContentSerializerIgnore]
        [XmlIgnore]
        public List<ItemStatisticModifier> ItemStatisticModifications
        {
            get { return Definition.ItemStatisticModifications; }
            set { Definition.ItemStatisticModifications = value; }
        }
        /// <summary>
        /// Finds the last modifier of the given type and returns a statistic generated from it with
        /// a null Random, leaving the choice of random source to GenerateModified. Returns null if
        /// no modifier matches.
        /// </summary>
        public ItemStatistic GetModifiedItemStatistic(ItemStatistic.ItemStatisticType type)
        {
            ItemStatisticModifier modifierRange = null;

            Definition.ItemStatisticModifications.ForEach(delegate(ItemStatisticModifier item) 
            {
                if (item.StatisticType == type)
                    modifierRange = item;

            });
            if (modifierRange == null)
                return null;

            return modifierRange.GenerateModified(null);
        }

        [XmlIgnore]
        [ContentSerializerIgnore]
        public List<ItemStatisticModifier> TargetItemStatisticModifications
        {
            get { return Definition.TargetItemStatisticModifications; }
            set { Definition.TargetItemStatisticModifications = value; }
        }
        /// <summary>
        /// Same lookup as GetModifiedItemStatistic, run over the modifications listed for the
        /// target instead of the item.
        /// </summary>
        public ItemStatistic GetTargetItemStatistic(ItemStatistic.ItemStatisticType type)
        {
            ItemStatisticModifier modifierRange = null;

            Definition.TargetItemStatisticModifications.ForEach(delegate(ItemStatisticModifier item)
            {
                if (item.StatisticType == type)
                    modifierRange = item;

            });
            if (modifierRange == null)
                return null;

            return modifierRange.GenerateModified(null);
        }

        [XmlIgnore]
        [ContentSerializerIgnore]
        public List<CharacterStatisticModifier> CharacterStatisticModifications
        {
            get { return Definition.CharacterStatisticModifications; }
            set { Definition.CharacterStatisticModifications = value; }
        }
        /// <summary>
        /// Same last-match lookup over the character statistic modifiers, returning null or a
        /// statistic generated with a null Random.
        /// </summary>
        public CharacterStatistic GetModifiedCharacterStatistic(CharacterStatistic.CharacterStatisticType type)
        {
            CharacterStatisticModifier modifierRange = null;

            Definition.CharacterStatisticModifications.ForEach(delegate(CharacterStatisticModifier item)
            {
                if (item.StatisticType == type)
                    modifierRange = item;

            });
            if (modifierRange == null)
                return null;

            return modifierRange.GenerateModified(null);
        }

        [XmlIgnore]
        [ContentSerializerIgnore]
        public List<CharacterStatisticModifier> TargetCharacterStatisticModifications
        {
            get { return Definition.TargetCharacterStatisticModifications; }
            set { Definition.TargetCharacterStatisticModifications = value; }
        }
        /// <summary>
        /// Target counterpart of GetModifiedCharacterStatistic, reading
        /// TargetCharacterStatisticModifications instead.
        /// </summary>
        public CharacterStatistic GetModifiedTargetCharacterStatistic(CharacterStatistic.CharacterStatisticType type)
        {
            CharacterStatisticModifier modifierRange = null;

            Definition.TargetCharacterStatisticModifications.ForEach(delegate(CharacterStatisticModifier item)
            {
                if (item.StatisticType == type)
                    modifierRange = item;

            });
            if (modifierRange == null)
                return null;

            return modifierRange.GenerateModified(null);
        }

        /// <summary>
        /// This and the four cue names below are plain strings stored on the item; nothing in this
        /// class loads or plays them.
        /// </summary>
        [ContentSerializer(Optional = true)]
        public string UsingCueName
        {
            get { return usingCueName; }
            set { usingCueName = value; }
        }
        [ContentSerializer(Optional = true)]
        public string TravelingCueName
        {
            get { return travelingCueName; }
            set { travelingCueName = value; }
        }
        [ContentSerializer(Optional = true)]
        public string ImpactCueName
        {
            get { return impactCueName; }
            set { impactCueName = value; }
        }
        [ContentSerializer(Optional = true)]
        public string BlockCueName
        {
            get { return blockCueName; }
            set { blockCueName = value; }
        }
        [ContentSerializer(Optional = true)]
        public string DestroyCueName
        {
            get { return destroyCueName; }
            set { destroyCueName = value; }
        }
        
        /// <summary>
        /// Only the texture's name is part of the content; the Texture2D itself lives in a separate
        /// field that is not serialized.
        /// </summary>
        [ContentSerializer(Optional = true)]
        public string IconTextureName
        {
            get { return iconTextureName; }
            set { iconTextureName = value; }
        }

        /// <summary>
        /// Read-only, and never serialized. Nothing in this class assigns it, so DrawIcon draws
        /// nothing until it is set.
        /// </summary>
        [ContentSerializerIgnore]
        [XmlIgnore]
        public Texture2D IconTexture
        {
            get { return iconTexture; }
        }

        /// <summary>
        /// Each sprite is an optional content object. Term sets the Texture of ItemSprite,
        /// UsingSprite and DestroySprite to null before dropping them.
        /// </summary>
        [ContentSerializer(Optional = true)]
        public AnimatingSpriteContent ItemSprite
        {
            get { return itemSprite; }
            set { itemSprite = value; }
        }

        [ContentSerializer(Optional = true)]
        public AnimatingSpriteContent UsingSprite
        {
            get { return usingSprite; }
            set { usingSprite = value; }
        }

        [ContentSerializer(Optional = true)]
        public AnimatingSpriteContent HitSprite
        {
            get { return hitSprite; }
            set { hitSprite = value; }
        }

        [ContentSerializer(Optional = true)]
        public AnimatingSpriteContent DestroySprite
        {
            get { return destroySprite; }
            set { destroySprite = value; }
        }

        [ContentSerializer(Optional = true)]
        public AnimatingSpriteContent Overlay
        {
            get { return overlay; }
            set { overlay = value; }
        }
        // Items
        private string usingCueName;
        private string travelingCueName;
        private string impactCueName;
        private string blockCueName;
        private string destroyCueName;
        // Visual Assets
        private string iconTextureName;
        private Texture2D iconTexture; 

        private AnimatingSpriteContent itemSprite;
        private AnimatingSpriteContent usingSprite;
        private AnimatingSpriteContent hitSprite;
        private AnimatingSpriteContent destroySprite;

        private AnimatingSpriteContent overlay;

        /// <summary>
        /// Throws for a null batch even when there is no texture to draw. Otherwise it draws the
        /// icon at its natural size, untinted, with its top-left corner at position.
        /// </summary>
        public virtual void DrawIcon(SpriteBatch spriteBatch, Vector2 position)
        {
            if (spriteBatch == null) throw new ArgumentNullException("spriteBatch");

            if (iconTexture != null)
                spriteBatch.Draw(iconTexture, position, Color.White);
        }
        /// <summary>
        /// Wraps the text by turning spaces into newlines in a StringBuilder copy and draws the
        /// result as a single string. The description field itself is never changed.
        /// </summary>
        public virtual void DrawDescription(SpriteBatch spriteBatch, SpriteFont spriteFont, 
            Color color, Vector2 position, int maximumCharactersPerLine, int maximumLines)
        {
            if (spriteBatch == null) throw new ArgumentNullException("spriteBatch");
            if (spriteFont == null) throw new ArgumentNullException("spriteFont");
            // Both limits must be at least 1. These checks run before the empty-description
            // return, so bad limits throw even when there is no text.
            if (maximumLines <= 0) throw new ArgumentOutOfRangeException("maximumLines");
            if (maximumCharactersPerLine <= 0) throw new ArgumentOutOfRangeException("maximumCharactersPerLine");

            // A null or empty description draws nothing.
            if (string.IsNullOrEmpty(description))
                return;
            // Text strictly shorter than the limit is drawn as is. A description exactly
            // maximumCharactersPerLine long takes the else branch, but the loop condition is false
            // at once, so it is also drawn unbroken.
            if (description.Length < maximumCharactersPerLine)
            {
                spriteBatch.DrawString(spriteFont, description, position, color);
            }
            else
            {
                StringBuilder stringBuilder = new StringBuilder(description);

                // Each pass inserts at most one break. Passes continue until the text after the
                // last break fits on one line or maximumLines passes have run, and any text beyond
                // that stays on the final line. Example: "aaa bbb ccc dd" with a limit of 8. The
                // first pass has lineLimit 8; the spaces at 3 and 7 are below it and 11 is not, so
                // index 7 becomes '\n'. Then 14 - 7 = 7 is not above 8, so the loop ends with the
                // lines "aaa bbb" and "ccc dd".
                for (int lineIndex = 0, previousIndex = 0;
                    description.Length - previousIndex > maximumCharactersPerLine && lineIndex < maximumLines;
                    lineIndex++)
                {
                    int searchIndex = previousIndex;
                    // On the first line, breaks can sit anywhere below index
                    // maximumCharactersPerLine counted from 0. On later lines, the limit is
                    // counted from just past the previous break.
                    int lineLimit = (lineIndex == 0 ? 0 : previousIndex + 1) + maximumCharactersPerLine;

                    // Moves forward over spaces while their index is below the limit of the line,
                    // which starts one past the last break. previousIndex ends on the last such
                    // space, and that space becomes the break.
                    while (searchIndex >= 0 && searchIndex < lineLimit)
                    {
                        previousIndex = searchIndex;
                        searchIndex = description.IndexOf(' ', previousIndex + 1);
                    }
                    // With a start index and a count of 1, this touches only that one position and
                    // changes it only if it holds a space. If no space was found below the limit,
                    // previousIndex is still the line's start, and nothing changes on this pass.
                    stringBuilder.Replace(' ', '\n', previousIndex, 1);
                }
                spriteBatch.DrawString(spriteFont, stringBuilder.ToString(), position, color);
            }
        }

        /// <summary>
        /// Drops graphics references first, then audio, then the definition. Afterwards the
        /// Definition-backed members throw until a new definition is assigned.
        /// </summary>
        public void Term()
        {
            TermGraphics();
            TermAudio();

            if (definition != null)
            {
                definition = null;
            }
        }

        /// <summary>
        /// Sets each sprite's Texture to null before dropping the sprite, so a sprite object still
        /// referenced elsewhere also loses its texture. Nothing here disposes the textures.
        /// </summary>
        protected void TermGraphics()
        {
            if (iconTexture != null)
            {
                iconTexture = null;
            }
            if (itemSprite != null)
            {
                itemSprite.Texture = null;
                itemSprite = null;
            }

            if (usingSprite != null)
            {
                usingSprite.Texture = null;
                usingSprite = null;
            }

            if (destroySprite != null)
            {
                destroySprite.Texture = null;
                destroySprite = null;
            }
        }
        protected void TermAudio()
        {
        }
    }
}
