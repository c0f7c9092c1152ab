/*
 * Describes a requirement tied to a challenge. It adds to ContentNameCount an optional name, a
 * completion intent and a completion scope, each typed by an option enum on Challenge.
 */
using System.Xml.Serialization;

using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
    public class ChallengeRequirement : ContentNameCount
    {
        private string name;
        private Challenge.CompletionIntentOption completionIntent;
        private Challenge.CompletionScopeOption completionScope;

        [ContentSerializer(Optional = true)]
        public string Name
        {
            get { return name; }
            set { name = value; }
        }
        [ContentSerializer(Optional = true)]
        public Challenge.CompletionIntentOption CompletionIntent
        {
            get { return completionIntent; }
            set { completionIntent = value; }
        }
        [ContentSerializer(Optional = true)]
        public Challenge.CompletionScopeOption CompletionScope
        {
            get { return completionScope; }
            set { completionScope = value; }
        }
    }

    /// <summary>
    /// Weight has no Optional flag, so content for this subclass must supply it, while the
    /// inherited fields stay optional.
    /// </summary>
    public class WeightedChallengeRequirement : ChallengeRequirement
    {
        private int weight;

        public int Weight
        {
            get { return weight; }
            set { weight = value; }
        }
    }
}
