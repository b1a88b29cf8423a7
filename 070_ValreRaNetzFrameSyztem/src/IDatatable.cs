namespace ValreRa.NetzFrame.Syztem
{

    /// <summary>
    /// interface for classes with datatable
    /// </summary>
    public interface IDataTable
    {

        // datatable from dataset on input or created
        void Add(System.Data.DataTable data);

    }

}
