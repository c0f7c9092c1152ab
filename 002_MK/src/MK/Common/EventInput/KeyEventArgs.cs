/*
 * Event data carrying a single XNA Keys value, set once in the constructor and exposed read-only
 * through KeyCode.
 */
using System;
using Microsoft.Xna.Framework.Input;
using MK.Common.EventInput;

namespace MK.Common.EventInput
{
    public class KeyEventArgs : EventArgs
    {
        private Keys keyCode;

        public KeyEventArgs(Keys keyCode)
        {
            this.keyCode = keyCode;
        }

        public Keys KeyCode
        {
            get 
            { return this.keyCode; }
        }
    }
}
