/*
 * Defines one stage: its display texts, a music cue name, a link to the next stage by content
 * name, and its list of Challenge entries. Clone builds a new Stage field by field, taking the
 * asset name from ContentObject and filling the challenge list with clones.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
    public class Stage : ContentObject
    {
        private string name;
        private string title;
        private string description;
        private string objectiveMessage;
        private string completionMessage;
        private string musicCueName;
        private string nextStageContentName;
        private string nextStageObjectiveMessage;

        /// <summary>
        /// The list is created up front so that Clone can append straight to a new stage's list.
        /// </summary>
        private List<Challenge> challengeEntries = new List<Challenge>();

        public string Name { get { return name; } set { name = value; } }
        public string Title { get { return title; } set { title = value; } }
        public string Description { get { return description; } set { description = value; } }
        public string ObjectiveMessage { get { return objectiveMessage; } set { objectiveMessage = value; } }
        public string CompletionMessage { get { return completionMessage; } set { completionMessage = value; } }
        public string MusicCueName { get { return musicCueName; } set { musicCueName = value; } }

        /// <summary>
        /// Only the two next-stage fields are optional; the other texts and MusicCueName are
        /// expected in content.
        /// </summary>
        [ContentSerializer(Optional = true)]
        public string NextStageContentName { get { return nextStageContentName; } set { nextStageContentName = value; } }
        [ContentSerializer(Optional = true)]
        public string NextStageObjectiveMessage { get { return nextStageObjectiveMessage; } set { nextStageObjectiveMessage = value; } }

        [XmlArray("ChallengeEntries"),
        XmlArrayItem("Item", typeof(Challenge))]
        public List<Challenge> ChallengeEntries { get { return challengeEntries; } set { challengeEntries = value; } }

        #region ICloneable Members

        /// <summary>
        /// Each Challenge is replaced by the result of its own Clone, so the copy holds a new list
        /// and adding or removing entries there leaves this stage's list unchanged. The strings are
        /// assigned directly, since they cannot be changed in place.
        /// </summary>
        public object Clone()
        {
            Stage myClone = new Stage();
            myClone.AssetName = this.AssetName;
            foreach (Challenge challenge in challengeEntries)
            {
                Challenge challengeClone = (Challenge)challenge.Clone();
                myClone.ChallengeEntries.Add(challengeClone);
            }
            myClone.completionMessage = this.completionMessage;
            myClone.description = this.description;
            myClone.nextStageContentName = this.nextStageContentName;
            myClone.nextStageObjectiveMessage = this.nextStageObjectiveMessage;
            myClone.name = this.name;
            myClone.title = this.title;
            myClone.objectiveMessage = this.objectiveMessage;
            myClone.musicCueName = this.MusicCueName;
            return myClone;
        }

        #endregion
    }
}
