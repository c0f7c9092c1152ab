namespace RALLARIO.Common.Define.Content.Movements
{
    /// <summary>
    /// The work around for not having any classes "visible" or "exposed" 
    /// in the content library is to provide this stub class which gets 
    /// around a problem in the content pipeline.
    /// 
    /// At the moment there is no other way to resolve the issue.
    /// </summary>
    public class Stub
    {
    }

}
