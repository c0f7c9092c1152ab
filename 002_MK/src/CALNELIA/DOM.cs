namespace CALNELIA
{//start namespace
    /// <summary>
    /// DOM 对象
    /// </summary>
    internal class DOM
    {
    }//end class DOM
}//end namespace
