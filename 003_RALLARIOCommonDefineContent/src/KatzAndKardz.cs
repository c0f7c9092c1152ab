/*
 * Groups two XmlSerializer-mapped help lists of KatzHelp and KardzHelp items; neither list is
 * created here, so each stays null until assigned.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace RALLARIO.Common.Define.Content
{
    public class KatzAndKardz
    {
        [XmlArray("KatzHelpItems"),
        XmlArrayItem("Item", typeof(KatzHelp))]
        public List<KatzHelp> KatzHelpItems;
        [XmlArray("KardzHelpItems"),
        XmlArrayItem("Item", typeof(KardzHelp))]
        public List<KardzHelp> KardzHelpItems;
    }
}
