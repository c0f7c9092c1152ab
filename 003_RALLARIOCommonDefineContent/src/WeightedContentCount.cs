/*
 * Extends a named, typed content count with an integer weight.
 */
namespace RALLARIO.Common.Define.Content
{
    public class WeightedContentCount : ContentNameCount
    {
        private int weight;

        public int Weight
        {
            get { return weight; }
            set { weight = value; }
        }
    }
}
