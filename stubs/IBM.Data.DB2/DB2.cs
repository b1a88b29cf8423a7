// Stand-in for the IBM DB2 .NET provider (IBM.Data.DB2), which no registry serves for net48:
// the members this project calls, handed on to System.Data.Odbc.
// The connection string goes to ODBC as it is, so it must name an ODBC driver or DSN for DB2.
// Callers: 057 Connection.vb, Server.vb, Data_Interfaces.vb; 007 DB2Interface.vb,
// StoredProcedure.vb, TypeGen.vb; 005 Sprocket.vb.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Data.Odbc;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;

namespace IBM.Data.DB2
{
    /// <summary>
    /// DB2 column types. TypeGen.DB2DB lists the names of the values 0 to 26 and Sprocket casts a
    /// stored number back, so the values run 0 to 26 without gaps.
    /// </summary>
    public enum DB2Type
    {
        Char = 0, VarChar, LongVarChar, Clob,
        Graphic, VarGraphic, LongVarGraphic, DbClob,
        SmallInt, Integer, BigInt, Decimal, Numeric, DecFloat, Real, Double, Float,
        Date, Time, Timestamp,
        Binary, VarBinary, LongVarBinary, Blob,
        Xml, RowId, Datalink
    }

    public class DB2Connection
    {
        internal readonly OdbcConnection Odbc;

        public event EventHandler<DB2InfoMessageEventArgs> InfoMessage;

        public DB2Connection(string connectionString)
        {
            Odbc = new OdbcConnection(connectionString);
            Odbc.InfoMessage += (s, e) => InfoMessage?.Invoke(this, new DB2InfoMessageEventArgs(e.Errors));
        }

        public ConnectionState State => Odbc.State;

        public void Open()
        {
            try { Odbc.Open(); }
            catch (OdbcException ex) { throw new DB2Exception(ex); }
        }

        public void Close() => Odbc.Close();

        public DB2Transaction BeginTransaction()
        {
            try { return new DB2Transaction(Odbc.BeginTransaction()); }
            catch (OdbcException ex) { throw new DB2Exception(ex); }
        }
    }

    public class DB2Transaction
    {
        internal readonly OdbcTransaction Odbc;

        internal DB2Transaction(OdbcTransaction transaction) { Odbc = transaction; }

        public void Commit()
        {
            try { Odbc.Commit(); }
            catch (OdbcException ex) { throw new DB2Exception(ex); }
        }

        public void Rollback()
        {
            try { Odbc.Rollback(); }
            catch (OdbcException ex) { throw new DB2Exception(ex); }
        }
    }

    public class DB2Command
    {
        internal readonly OdbcCommand Odbc;
        private string _text;

        public DB2Command(string commandText, DB2Connection connection, DB2Transaction transaction)
        {
            _text = commandText;
            Odbc = new OdbcCommand(commandText, connection?.Odbc, transaction?.Odbc);
        }

        public CommandType CommandType { get; set; } = CommandType.Text;

        public DB2ParameterCollection Parameters { get; } = new DB2ParameterCollection();

        public int ExecuteNonQuery()
        {
            Ready();
            try { return Odbc.ExecuteNonQuery(); }
            catch (OdbcException ex) { throw new DB2Exception(ex); }
        }

        public object ExecuteScalar()
        {
            Ready();
            try { return Odbc.ExecuteScalar(); }
            catch (OdbcException ex) { throw new DB2Exception(ex); }
        }

        /// <summary>
        /// ODBC binds parameters by position. A procedure name becomes the ODBC call escape
        /// "{? = call NAME(?, ...)}", with the return value bound first, then the others in the
        /// order they were added.
        /// </summary>
        internal void Ready()
        {
            var ordered = Parameters.Items.Where(p => p.Direction == ParameterDirection.ReturnValue)
                .Concat(Parameters.Items.Where(p => p.Direction != ParameterDirection.ReturnValue)).ToList();
            Odbc.Parameters.Clear();
            foreach (var p in ordered) Odbc.Parameters.Add(p.Odbc);

            Odbc.CommandType = CommandType.Text;
            if (CommandType != CommandType.StoredProcedure) { Odbc.CommandText = _text; return; }

            var call = new StringBuilder("{");
            int args = ordered.Count;
            if (args > 0 && ordered[0].Direction == ParameterDirection.ReturnValue) { call.Append("? = "); args--; }
            call.Append("call ").Append(_text);
            if (args > 0) call.Append('(').Append(string.Join(", ", Enumerable.Repeat("?", args))).Append(')');
            Odbc.CommandText = call.Append('}').ToString();
        }
    }

    public class DB2Parameter
    {
        internal readonly OdbcParameter Odbc;

        /// <summary>
        /// The constructor is internal, so parameters come only from DB2ParameterCollection.Add.
        /// ParameterName has no setter, so a parameter cannot be renamed afterward. The IBM
        /// provider's DB2Parameter, by contrast, can be created directly and renamed.
        /// </summary>
        internal DB2Parameter(string name, DB2Type type, int size)
        {
            Odbc = new OdbcParameter(name, ToOdbc(type), size);
        }

        public string ParameterName => Odbc.ParameterName;

        public object Value
        {
            get => Odbc.Value;
            set => Odbc.Value = value;
        }

        public ParameterDirection Direction
        {
            get => Odbc.Direction;
            set => Odbc.Direction = value;
        }

        /// <summary>
        /// Each DB2Type is sent to the driver as the nearest ODBC type, so DecFloat, Xml, RowId and
        /// Datalink values arrive as Decimal, NText, VarBinary and VarChar rather than as the
        /// native DB2 types that the IBM provider binds.
        /// </summary>
        private static OdbcType ToOdbc(DB2Type type)
        {
            switch (type)
            {
                case DB2Type.Char: return OdbcType.Char;
                case DB2Type.VarChar: return OdbcType.VarChar;
                case DB2Type.LongVarChar: return OdbcType.Text;
                case DB2Type.Clob: return OdbcType.Text;
                case DB2Type.Graphic: return OdbcType.NChar;
                case DB2Type.VarGraphic: return OdbcType.NVarChar;
                case DB2Type.LongVarGraphic: return OdbcType.NText;
                case DB2Type.DbClob: return OdbcType.NText;
                case DB2Type.SmallInt: return OdbcType.SmallInt;
                case DB2Type.Integer: return OdbcType.Int;
                case DB2Type.BigInt: return OdbcType.BigInt;
                case DB2Type.Decimal: return OdbcType.Decimal;
                case DB2Type.Numeric: return OdbcType.Numeric;
                case DB2Type.DecFloat: return OdbcType.Decimal;
                case DB2Type.Real: return OdbcType.Real;
                case DB2Type.Double: return OdbcType.Double;
                case DB2Type.Float: return OdbcType.Double;
                case DB2Type.Date: return OdbcType.Date;
                case DB2Type.Time: return OdbcType.Time;
                case DB2Type.Timestamp: return OdbcType.DateTime;
                case DB2Type.Binary: return OdbcType.Binary;
                case DB2Type.VarBinary: return OdbcType.VarBinary;
                case DB2Type.LongVarBinary: return OdbcType.Image;
                case DB2Type.Blob: return OdbcType.Image;
                case DB2Type.Xml: return OdbcType.NText;
                case DB2Type.RowId: return OdbcType.VarBinary;
                case DB2Type.Datalink: return OdbcType.VarChar;
                default: throw new ArgumentOutOfRangeException(nameof(type), type, "Not a DB2Type.");
            }
        }
    }

    public class DB2ParameterCollection
    {
        internal readonly List<DB2Parameter> Items = new List<DB2Parameter>();

        public DB2Parameter Add(string parameterName, DB2Type type, int size)
        {
            var p = new DB2Parameter(parameterName, type, size);
            Items.Add(p);
            return p;
        }

        /// <summary>DB2 names are not case sensitive.</summary>
        public DB2Parameter this[string parameterName] =>
            Items.FirstOrDefault(p => string.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
            ?? throw new IndexOutOfRangeException("No parameter named " + parameterName + ".");

        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public class DB2DataAdapter
    {
        private readonly DB2Command _command;
        private readonly OdbcDataAdapter _odbc;

        public DB2DataAdapter(DB2Command selectCommand)
        {
            _command = selectCommand;
            _odbc = new OdbcDataAdapter(selectCommand.Odbc);
        }

        public int Fill(DataSet dataSet)
        {
            _command.Ready();
            try { return _odbc.Fill(dataSet); }
            catch (OdbcException ex) { throw new DB2Exception(ex); }
        }
    }

    [Serializable]
    public class DB2Error
    {
        internal DB2Error(OdbcError error)
        {
            Message = error.Message;
            NativeError = error.NativeError;
            Source = error.Source;
            SQLState = error.SQLState;
        }

        public string Message { get; }
        public int NativeError { get; }
        public string Source { get; }
        public string SQLState { get; }
    }

    /// <summary>
    /// Source is "IBM.Data.DB2", by which the AlbeMex MessageCatcher (part 031) tells DB2 errors.
    /// </summary>
    [Serializable]
    public class DB2Exception : Exception
    {
        internal DB2Exception(OdbcException inner) : this(inner.Message, inner.Errors.Cast<OdbcError>(), inner) { }

        internal DB2Exception(string message, IEnumerable<OdbcError> errors, Exception inner = null) : base(message, inner)
        {
            Errors = new ReadOnlyCollection<DB2Error>(errors.Select(e => new DB2Error(e)).ToList());
            Source = "IBM.Data.DB2";
        }

        protected DB2Exception(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            Errors = (ReadOnlyCollection<DB2Error>)info.GetValue(nameof(Errors), typeof(ReadOnlyCollection<DB2Error>));
        }

        public ReadOnlyCollection<DB2Error> Errors { get; }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue(nameof(Errors), Errors);
        }
    }

    /// <summary>
    /// Connection.vb reads each entry of Errors as a DB2Exception with its own Errors, so every
    /// ODBC message becomes one exception holding that one error.
    /// </summary>
    public class DB2InfoMessageEventArgs : EventArgs
    {
        internal DB2InfoMessageEventArgs(OdbcErrorCollection errors)
        {
            Errors = new ReadOnlyCollection<DB2Exception>(errors.Cast<OdbcError>()
                .Select(e => new DB2Exception(e.Message, new[] { e })).ToList());
        }

        public ReadOnlyCollection<DB2Exception> Errors { get; }
    }
}
