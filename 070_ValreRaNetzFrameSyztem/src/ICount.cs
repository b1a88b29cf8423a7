namespace ValreRa.NetzFrame.Syztem
{

    /// interface for classes with count
    public interface ICount
    {

        /// count as number
        uint Count { get; }

        /// cout of count as number
        uint OfCount { get; }
    }

}
