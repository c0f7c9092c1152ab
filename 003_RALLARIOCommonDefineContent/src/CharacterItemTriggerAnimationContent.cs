/*
 * Describes how one character animates for one item trigger through five sprite groups: move
 * forward, move backward, idle, action and action transition overlay. Each group pairs an
 * AnimatingSpriteContent with an interval and a loop flag, and the action and overlay groups also
 * carry offsets. CharacterName, ItemName and Trigger carry no Optional flag, so content must give
 * all three.
 */
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework;

namespace RALLARIO.Common.Define.Content
{
    public class CharacterItemTriggerAnimationContent : ContentObject
    {
        private string characterName;
        private string itemName;
        private ItemModifier.ItemModifierTrigger trigger;

        private AnimatingSpriteContent moveForwardSprite;
        /// <summary>
        /// The field initializers supply 200 to every interval, so an interval left out of content
        /// keeps 200 rather than 0. No time unit is stated here.
        /// </summary>
        private int moveForwardAnimationInterval = 200;
        /// <summary>
        /// Loop flags default to false when omitted.
        /// </summary>
        private bool isMoveForwardALoop;

        private AnimatingSpriteContent moveBackwardSprite;
        private int moveBackwardAnimationInterval = 200;
        private bool isMoveBackwardALoop;

        private AnimatingSpriteContent idleSprite;
        private int idleAnimationInterval = 200;
        private bool isIdleALoop;

        private AnimatingSpriteContent actionSprite;
        private int actionAnimationInterval = 200;
        private bool isActionALoop;
        /// <summary>
        /// Only the action group has a frame offset; it and the overlay also carry a Vector2
        /// offset, which stays at zero when left out.
        /// </summary>
        private int actionTransitionFrameOffset;
        private Vector2 actionTransitionSourceOffset;

        private AnimatingSpriteContent actionTransitionOverlaySprite;
        private int actionTransitionOverlayAnimationInterval = 200;
        private bool isActionTransitionOverlayALoop;
        private Vector2 actionTransitionOverlaySourceOffset;

        public string CharacterName { get { return characterName; } set { characterName = value; } }
        public string ItemName { get { return itemName; } set { itemName = value; } }
        public ItemModifier.ItemModifierTrigger Trigger { get { return trigger; } set { trigger = value; } }

        /// <summary>
        /// MoveForwardSprite and IdleSprite lack the Optional flag, so the content serializer
        /// expects them in every entry, while the other three sprites may be absent and then stay
        /// null. All sprite properties are virtual, so a subclass can change how they are stored or
        /// returned.
        /// </summary>
        public virtual AnimatingSpriteContent MoveForwardSprite { get { return moveForwardSprite; } set { moveForwardSprite = value; } }
        [ContentSerializer(Optional = true)]
        public int MoveForwardAnimationInterval { get { return moveForwardAnimationInterval; } set { moveForwardAnimationInterval = value; } }
        [ContentSerializer(Optional = true)]
        public bool IsMoveForwardALoop { get { return isMoveForwardALoop; } set { isMoveForwardALoop = value; } }

        [ContentSerializer(Optional = true)]
        public virtual AnimatingSpriteContent MoveBackwardSprite { get { return moveBackwardSprite; } set { moveBackwardSprite = value; } }
        [ContentSerializer(Optional = true)]
        public int MoveBackwardAnimationInterval { get { return moveBackwardAnimationInterval; } set { moveBackwardAnimationInterval = value; } }
        [ContentSerializer(Optional = true)]
        public bool IsMoveBackwardALoop { get { return isMoveBackwardALoop; } set { isMoveBackwardALoop = value; } }

        public virtual AnimatingSpriteContent IdleSprite { get { return idleSprite; } set { idleSprite = value; } }
        [ContentSerializer(Optional = true)]
        public int IdleAnimationInterval { get { return idleAnimationInterval; } set { idleAnimationInterval = value; } }
        [ContentSerializer(Optional = true)]
        public bool IsIdleALoop { get { return isIdleALoop; } set { isIdleALoop = value; } }

        [ContentSerializer(Optional = true)]
        public virtual AnimatingSpriteContent ActionSprite { get { return actionSprite; } set { actionSprite = value; } }
        [ContentSerializer(Optional = true)]
        public int ActionAnimationInterval { get { return actionAnimationInterval; } set { actionAnimationInterval = value; } }
        [ContentSerializer(Optional = true)]
        public bool IsActionALoop { get { return isActionALoop; } set { isActionALoop = value; } }
        [ContentSerializer(Optional = true)]
        public int ActionTransitionFrameOffset { get { return actionTransitionFrameOffset; } set { actionTransitionFrameOffset = value; } }
        [ContentSerializer(Optional = true)]
        public Vector2 ActionTransitionSourceOffset { get { return actionTransitionSourceOffset; } set { actionTransitionSourceOffset = value; } }

        [ContentSerializer(Optional = true)]
        public virtual AnimatingSpriteContent ActionTransitionOverlaySprite { get { return actionTransitionOverlaySprite; } set { actionTransitionOverlaySprite = value; } }
        [ContentSerializer(Optional = true)]
        public int ActionTransitionOverlayAnimationInterval { get { return actionTransitionOverlayAnimationInterval; } set { actionTransitionOverlayAnimationInterval = value; } }
        [ContentSerializer(Optional = true)]
        public bool IsActionTransitionOverlayALoop { get { return isActionTransitionOverlayALoop; } set { isActionTransitionOverlayALoop = value; } }
        [ContentSerializer(Optional = true)]
        public Vector2 ActionTransitionOverlaySourceOffset { get { return actionTransitionOverlaySourceOffset; } set { actionTransitionOverlaySourceOffset = value; } }
    }
}
