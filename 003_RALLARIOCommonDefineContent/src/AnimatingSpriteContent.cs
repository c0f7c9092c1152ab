using System;
using System.Collections.Generic;
using System.Xml.Serialization;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

namespace RALLARIO.Common.Define.Content
{
    /// <summary>
    /// A named run of frames on a sprite sheet: FrameCount frames from StartFrame on.
    /// </summary>
    public class AnimatingSpriteClip
    {
        private string name;
        private int startFrame;
        private int frameCount = 1;
        private bool isLooping = true;

        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        [ContentSerializer(Optional = true)]
        public int StartFrame
        {
            get { return startFrame; }
            set { startFrame = value; }
        }

        [ContentSerializer(Optional = true)]
        public int FrameCount
        {
            get { return frameCount; }
            set { frameCount = value; }
        }

        /// <summary>
        /// Defaults to true. A clip that does not loop stops on its last frame.
        /// </summary>
        [ContentSerializer(Optional = true)]
        public bool IsLooping
        {
            get { return isLooping; }
            set { isLooping = value; }
        }
    }

    /// <summary>
    /// A sprite sheet of equal frames laid out in rows, left to right, and its named animations.
    /// It is read from content and is also the live sprite: Update steps the frames, Draw draws
    /// the current one. Until PlayAnimation picks a named animation, and after it is given a name
    /// that is not among the Animations, the sheet's first FrameCount frames play as a loop.
    /// </summary>
    public class AnimatingSpriteContent
    {
        private string textureName;
        private Texture2D texture;
        private int interval = 100;
        private Point frameSize;
        private int frameCount = 1;
        private Vector2 sourceOffset;
        private List<AnimatingSpriteClip> animations = new List<AnimatingSpriteClip>();

        private AnimatingSpriteClip currentAnimation;
        private int currentFrame;
        private double elapsedTime;
        private bool isPlaybackComplete;

        #region Content

        public string TextureName
        {
            get { return textureName; }
            set { textureName = value; }
        }

        /// <summary>
        /// Milliseconds each frame is shown. Defaults to 100; zero or less holds the frame.
        /// </summary>
        [ContentSerializer(Optional = true)]
        public int Interval
        {
            get { return interval; }
            set { interval = value; }
        }

        /// <summary>
        /// Width and height of one frame. When omitted, the texture is one row of FrameCount
        /// frames.
        /// </summary>
        [ContentSerializer(Optional = true)]
        public Point FrameSize
        {
            get { return frameSize; }
            set { frameSize = value; }
        }

        [ContentSerializer(Optional = true)]
        public int FrameCount
        {
            get { return frameCount; }
            set { frameCount = value; }
        }

        /// <summary>
        /// Pixels added to the position of every source rectangle.
        /// </summary>
        [ContentSerializer(Optional = true)]
        public Vector2 SourceOffset
        {
            get { return sourceOffset; }
            set { sourceOffset = value; }
        }

        [ContentSerializer(Optional = true)]
        public List<AnimatingSpriteClip> Animations
        {
            get { return animations; }
            set { animations = value; }
        }

        #endregion

        #region Run time

        /// <summary>
        /// Loaded by the game from TextureName; never serialized.
        /// </summary>
        [XmlIgnore]
        [ContentSerializerIgnore]
        public Texture2D Texture
        {
            get { return texture; }
            set { texture = value; }
        }

        /// <summary>
        /// True once an animation that does not loop has shown its last frame for a full Interval.
        /// </summary>
        [XmlIgnore]
        [ContentSerializerIgnore]
        public bool IsPlaybackComplete
        {
            get { return isPlaybackComplete; }
        }

        /// <summary>
        /// The part of the texture showing the current frame, moved by SourceOffset.
        /// </summary>
        [XmlIgnore]
        [ContentSerializerIgnore]
        public Rectangle SourceRectangle
        {
            get
            {
                int width = frameSize.X;
                int height = frameSize.Y;
                if ((width <= 0 || height <= 0) && texture != null)
                {
                    width = texture.Width / Math.Max(1, frameCount);
                    height = texture.Height;
                }
                int columns = (texture != null && width > 0) ? Math.Max(1, texture.Width / width) : int.MaxValue;
                int frame = (currentAnimation != null ? currentAnimation.StartFrame : 0) + currentFrame;
                return new Rectangle((frame % columns) * width + (int)sourceOffset.X,
                    (frame / columns) * height + (int)sourceOffset.Y, width, height);
            }
        }

        /// <summary>
        /// Starts the named animation from its first frame.
        /// </summary>
        public void PlayAnimation(string animationName)
        {
            currentAnimation = animations == null ? null : animations.Find(item => item.Name == animationName);
            currentFrame = 0;
            elapsedTime = 0;
            isPlaybackComplete = false;
        }

        public void Update(GameTime gameTime)
        {
            if (isPlaybackComplete || interval <= 0)
                return;
            int count = Math.Max(1, currentAnimation != null ? currentAnimation.FrameCount : frameCount);
            bool isLooping = currentAnimation == null || currentAnimation.IsLooping;
            elapsedTime += gameTime.ElapsedGameTime.TotalMilliseconds;
            while (elapsedTime >= interval)
            {
                elapsedTime -= interval;
                if (currentFrame + 1 < count)
                    currentFrame++;
                else if (isLooping)
                    currentFrame = 0;
                else
                {
                    isPlaybackComplete = true;
                    elapsedTime = 0;
                    break;
                }
            }
        }

        public void Draw(SpriteBatch spriteBatch, Vector2 position)
        {
            Draw(spriteBatch, position, Color.White, 1f, SpriteEffects.None);
        }

        /// <summary>
        /// Throws on a null batch. Draws nothing while there is no texture.
        /// </summary>
        public void Draw(SpriteBatch spriteBatch, Vector2 position, Color color, float scale, SpriteEffects effects)
        {
            if (spriteBatch == null) throw new ArgumentNullException("spriteBatch");

            if (texture != null)
                spriteBatch.Draw(texture, position, SourceRectangle, color, 0f, Vector2.Zero, scale, effects, 0f);
        }

        /// <summary>
        /// A copy that animates on its own: the animations are copied, the texture is shared.
        /// </summary>
        public object Clone()
        {
            AnimatingSpriteContent clone = (AnimatingSpriteContent)MemberwiseClone();
            if (animations != null)
            {
                clone.animations = animations.ConvertAll(item => new AnimatingSpriteClip
                {
                    Name = item.Name, StartFrame = item.StartFrame, FrameCount = item.FrameCount, IsLooping = item.IsLooping
                });
                int index = animations.IndexOf(currentAnimation);
                if (index >= 0)
                    clone.currentAnimation = clone.animations[index];
            }
            return clone;
        }

        #endregion
    }
}
