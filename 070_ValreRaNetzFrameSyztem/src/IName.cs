namespace ValreRa.NetzFrame.Syztem
{

    /// <summary>
    /// interface for classes with name
    /// </summary>
    public interface IName
    {

        /// name string needer by classes
        string Name { get; set; }
    }

}
