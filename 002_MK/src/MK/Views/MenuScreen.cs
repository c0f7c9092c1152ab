using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using System.IO;

using MK.Managers;


namespace MK.Views
{
    /// <summary>
    /// Base class for screens that contain a menu of options. The user can
    /// move up and down to select an entry, or cancel to back out of the screen.
    /// </summary>
    public abstract partial class MenuScreen : GameScreen
    {
        /// <summary>
        /// Entries shown by the menu; derived screens fill this through MenuEntries.
        /// </summary>
        protected List<MenuEntry> menuEntries;
        /// <summary>
        /// selectedEntry is the chosen index, and hasFocusEntry is the highlighted one.
        /// </summary>
        protected int selectedEntry;
        protected int hasFocusEntry;
        protected Vector2 _detailPanelPosition;
        protected int descriptionWidth;
        /// <summary>
        /// Keeps the previous selection so PreviousEntryIndex can report what changed.
        /// </summary>
        protected int oldSelectedEntry;

        /// <summary>
        /// Gets or sets the position of the menu screen's description detail panel
        /// </summary>
        public Vector2 DescriptionPosition
        {
            get { return _detailPanelPosition; }
            set { _detailPanelPosition = value; }
        }


        /// <summary>
        /// Gets the width of the menu screen's description detail panel
        /// </summary>
        public int DescriptionWidth
        {
            get { return descriptionWidth; }
        }


        /// <summary>
        /// Gets the list of menu entries, so derived classes can add
        /// or change the menu contents.
        /// </summary>
        protected IList<MenuEntry> MenuEntries
        {
            get { return menuEntries; }
        }


        /// <summary>
        /// Gets the currently selected menu entry.
        /// </summary>
        protected MenuEntry SelectedMenuEntry
        {
            get { return menuEntries[selectedEntry]; }
        }


        /// <summary>
        /// Gets the index of the previously selected entry.
        /// </summary>
        protected int PreviousEntryIndex
        {
            get { return oldSelectedEntry; }
        }




        /// <summary>
        /// Loads the memory block that was written to disk with the Save method.
        /// </summary>
        public void Load(BinaryReader reader)
        {
            return;

        }

        /// <summary>
        /// Saves a block of memory to the disk for this screen.
        /// </summary>
        public void Save(BinaryWriter writer)
        {
            return;
        }

        /// <summary>
        /// Event-handler form so it can be hooked directly to an event; it forwards to the
        /// parameterless OnCancel.
        /// </summary>
        protected void OnCancel(object sender, EventArgs e)
        {
            OnCancel();
        }
    }
}
