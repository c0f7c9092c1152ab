/*
 * Holds game-wide settings loaded from content: stage content names, font names, an available-card
 * count and a list of themes. It is plain get/set storage with no logic.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;

namespace RALLARIO.Common.Define.Content
{
  public class GameConfiguration
    {
      private List<string> stageContentNames;
      public List<string> StageContentNames {
        get { return stageContentNames; }
        set { stageContentNames = value; }
      }

      /// <summary>
      /// Only fontNames starts as an empty list. The stage-name and theme lists stay null until a
      /// setter assigns them, so code that reads them before loading must handle null.
      /// </summary>
      private List<string> fontNames = new List<string>();
      [XmlArray("FontNames"), XmlArrayItem("Item", typeof(string))]
      public List<string> FontNames {
        get { return fontNames; }
        set { fontNames = value; }
      }

      private int availableCards;
      public int AvailableCards {
        get { return availableCards; }
        set { availableCards = value; }
      }

      private List<ThemeContent> themes;
      public List<ThemeContent> Themes
      {
        get { return themes; }
        set { themes = value; }
      }

    }
}
