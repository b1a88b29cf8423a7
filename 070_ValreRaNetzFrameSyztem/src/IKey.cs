namespace ValreRa.NetzFrame.Syztem
{

    /// <summary>
    /// interface for classes with key string
    /// </summary>
    public interface IKey : IId, IName, ITag
    {

        /// key of collection item
        string Key { get; }
    }

}
