namespace ValreRa.NetzFrame.Syztem
{

    /// <summary>
    /// interface for classes with dataset
    /// </summary>
    public interface IDataSet
    {
        // dataset on input or created
        void Add(System.Data.DataSet data);
    }

}
