/*
 * Defines a randomized change to one item attribute, with optional frequency, duration, trigger
 * and asset restrictions, and turns it into concrete values. GenerateModified draws an
 * ItemAttribute from ModifyRange. The two string methods format the attribute type together with
 * the range. Add and the + operator shift the range by an attribute's value.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
namespace RALLARIO.Common.Define.Content
{
	public class ItemAttributeModifier{
		private RALLARIO.Common.Define.Content.ItemAttribute.ItemAttributeType attributeType;
		public ItemAttribute.ItemAttributeType AttributeType
				{
						get { return attributeType; }
						set { attributeType = value;}
				}
		[ContentSerializer(Optional = true)]
		public Int32Range ModifyRange;
		[ContentSerializer(Optional = true)]
		public Int32Range Frequency;
		[ContentSerializer(Optional = true)]
		public Int32Range Duration;
		private ItemModifier.ItemModifierTrigger trigger;
		[ContentSerializer(Optional = true)]
		public ItemModifier.ItemModifierTrigger Trigger
				{
						get { return trigger; }
						set { trigger = value;}
				}
		[ContentSerializer(Optional = true)]
		public List<AssetQualifier> Restrictions;
		public ItemAttribute GenerateModified(Random random)
		{
			// When the caller passes no generator, a new Random is created for this call instead
			// of the method failing.
			if(random == null) random = new Random();
			// Only AttributeType and a value drawn from ModifyRange feed the result. Frequency,
			// Duration, Trigger and Restrictions are not consulted here.
			ItemAttribute rv = new ItemAttribute(AttributeType,ModifyRange.GenerateValue(random));
			return rv;
		}
		public override string ToString ()
		{
			System.Text.StringBuilder rv = new System.Text.StringBuilder();
			rv.Append(AttributeType.ToString() + ":");
			rv.Append(ModifyRange.ToString());
			return rv.ToString();
		}
		public string GetModifierString ()
		{
			System.Text.StringBuilder rv = new System.Text.StringBuilder();
			// Returns an empty string when both bounds are zero. For example, a 0..0 range
			// produces "", while 0..5 produces the type name, a colon and ModifyRange's own text.
			if(ModifyRange.Minimum != 0 || ModifyRange.Maximum != 0)
            {
                rv.Append(AttributeType.ToString() + ":");
                rv.Append(ModifyRange.ToString());
            }
			return rv.ToString();
		}
		public static ItemAttributeModifier Add(ItemAttributeModifier value1, ItemAttribute value2)
		{
			// The new modifier receives only the shifted range. Its attribute type, trigger and
			// the other members keep their defaults.
			ItemAttributeModifier rv = new ItemAttributeModifier();
			rv.ModifyRange = value1.ModifyRange + value2.Value;
			return rv;
		}
		public static ItemAttributeModifier operator +(ItemAttributeModifier value1, ItemAttribute value2)
		{
						return Add(value1, value2);
		}
  }
}
