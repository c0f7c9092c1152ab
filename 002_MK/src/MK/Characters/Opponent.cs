using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Graphics;


using RALLARIO.Common.Define.Content;

using MK.Common;
using MK.Items;
using MK.Managers;
using MK.Storage;
using MK.World;


namespace MK.Characters
{
    /// <summary>
    /// Opponent
    /// </summary>
    public class Opponent
    {
        /// <summary>
        /// Opponent
        /// </summary>
        public Opponent() { }
    }
}
