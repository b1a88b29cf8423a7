/*
 * Declares the contracts for SQL Server work. IMssqlServer runs stored procedures or query text
 * and returns tables, data sets, row counts, scalars or identities. IMssqlcrud lets an entity
 * build select, insert, update and delete procedure objects, which can then be passed to
 * IMssqlServer's Execute overloads. ISqlsvrconn opens and closes a SqlConnection. Messages and
 * results also reach callers through the Print and Results events.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ValreRa.NetzFrame.Data.HardDrive;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValreRa.NetzFrame.Data.@base;

namespace ValreRa.NetzFrame.Data.@base
{
    public delegate void PrintEventHandler(Objects.PrintMessage printOut);
    /// <summary>
    /// hasError is passed by ref, so a handler can set it and the code raising the event sees the
    /// changed flag after the call.
    /// </summary>
    public delegate void ResultsEventHandler(object returned, Objects.SprocOutputs sprocOuts, ref bool hasError);

    public interface IMssqlServer
    {
        void Execute(Objects.ISqlServerStoredProcedure storedProcedure);
        DataTable ExecuteForDataTable(Objects.ISqlServerStoredProcedure storedProcedure);
        /// <summary>
        /// Takes a sequence of procedures but returns a single DataTable, whereas
        /// ExecuteForDataTables returns an Objects.DataTables.
        /// </summary>
        DataTable ExecuteForDataTableUnion(IEnumerable<Objects.ISqlServerStoredProcedure> storedProcedures);
        DataSet ExecuteForDataSet(Objects.ISqlServerStoredProcedure storedProcedure);
        void Execute(IEnumerable<Objects.ISqlServerStoredProcedure> storedProcedures);
        DataTable ExecuteForDataTable(IEnumerable<Objects.ISqlServerStoredProcedure> storedProcedures);
        Objects.DataTables ExecuteForDataTables(IEnumerable<Objects.ISqlServerStoredProcedure> storedProcedures);
        Objects.DataSets ExecuteForDataSets(IEnumerable<Objects.ISqlServerStoredProcedure> storedProcedures);
        void Execute(string query);
        DataTable ExecuteForDataTable(string query);
        DataSet ExecuteForDataSet(string query);
        /// <summary>
        /// Execute the Query and return how many rows were affected.
        /// </summary>
        /// <param name="query">Sql Statement</param>        
        /// <returns>the number of rows affected</returns>
        Int32 ExecuteForRowsAffected(string query);
        /// <summary>
        /// Execute the Sql Query and return the Scalar Value like "SELECT COUNT(*) FROM MYTABLE"
        /// </summary>
        /// <param name="query">Sql Command</param>
        Object ExecuteForScalarValue(string query);

        Int32 ExecuteForIdentity(string query);
        event PrintEventHandler Print;
        event ResultsEventHandler Results;
        /// <summary>
        /// Returned and Outputs have the same types the Results event passes.
        /// </summary>
        object Returned { get; }
        /// <summary>
        /// The procedure is passed by ref, so an implementation may replace the caller's reference.
        /// </summary>
        string[] AddStoredProcedureParams(ref Objects.ISqlServerStoredProcedure storedProcedure);
        Objects.SprocOutputs Outputs { get; }

    }
    public interface IMssqlcrud
    {
        Objects.ISqlServerStoredProcedure Selex(IMssqlServer sqLserver);
        Objects.ISqlServerStoredProcedure Insert(IMssqlServer sqLserver);
        Objects.ISqlServerStoredProcedure Update(IMssqlServer sqLserver);
        Objects.ISqlServerStoredProcedure Delete(IMssqlServer sqLserver);
        /// <summary>
        /// Builds the named procedure with the entity's current values; the four above call it.
        /// </summary>
        void GetSproc(ref IMssqlServer sqLserver, string sprocName, ref Objects.ISqlServerStoredProcedure sproc);
    }

    [CLSCompliant(false)]
    public interface ISqlsvrconn
    {
        SqlConnection Connect();
        void Disconnect();
        bool Hold { get; set; }
        string AppName { get; }
        /// <summary>
        /// This nested delegate is a separate type from the namespace-level PrintEventHandler, so a
        /// handler of one type can't be assigned directly to the other.
        /// </summary>
        public delegate void PrintEventHandler(Objects.PrintMessage printOut);
        event PrintEventHandler Print;
    }
}
