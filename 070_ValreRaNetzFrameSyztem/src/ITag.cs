namespace ValreRa.NetzFrame.Syztem
{

    /// <summary>
    /// interface for classes with tag
    /// </summary>
    public interface ITag
    {

        /// tag property
        object Tag { get; set; }
    }

}
