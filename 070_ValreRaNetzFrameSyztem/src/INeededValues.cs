/// <summary>
/// interface for classes with needed values
/// </summary>
namespace ValreRa.NetzFrame.Syztem
{
    /// <summary>
    /// HasNeededValues reports a check; NeededValuesAre lists the pairs involved.
    /// </summary>
    public interface INeededValues
    {

        /// needed value by classes
        bool HasNeededValues();

        /// list of values needed
        NameValuePairList NeededValuesAre { get; }

    }

}
