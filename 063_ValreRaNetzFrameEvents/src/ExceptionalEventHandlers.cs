using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using ValreRa.NetzFrame.Data.@base.Objects;
using ValreRa.NetzFrame.Data.HardDrive;
using ValreRa.NetzFrame.Exceptions;

namespace ValreRa.NetzFrame.Events {
   /// <summary>
   /// Represents the method that will handle an event that does not takes any parameters and has no return value
   /// </summary>
   [Serializable]
   public delegate void VoidNoParamEventHandler();
   /// <summary>
   /// Represents the method that will handle an event that have void parameters
   /// </summary>
   /// <param name="bytes">Bytes value.</param>
   [Serializable]
   public delegate void VoidByteArrayParamEventHandler(byte[] bytes);
   /// <summary>
   /// Represents the method that will handle an event that have void out parameters
   /// </summary>
   /// <param name="bytes">Bytes values.</param>
   [Serializable]
   public delegate void VoidByteArrayParamEventHandlerOut(out byte[] bytes);
   /// <summary>
   /// Represents the method that will handle an event that have void ref parameters
   /// </summary>
   /// <param name="bytes">Bytes values.</param>
   [Serializable]
   public delegate void VoidByteArrayParamEventHandlerRef(ref byte[] bytes);

   /// <summary>
   /// Void byte parameter event handler.
   /// </summary>
   /// <param name="num">Number value.</param>
   [Serializable]
   public delegate void VoidByteParamEventHandler(byte num);

   /// <summary>
   /// Void out byte parameter event handler.
   /// </summary>
   /// <param name="num">Number value.</param>
   [Serializable]
   public delegate void VoidByteParamEventHandlerOut(out byte num);

   /// <summary>
   /// Void ref byte parameter event handler.
   /// </summary>
   /// <param name="num">Number value.</param>
   [Serializable]
   public delegate void VoidByteParamEventHandlerRef(ref byte num);
   /// <summary>
   /// Void char array parameter event handler.
   /// </summary>
   /// <param name="chars">Characters value.</param>
   [Serializable]
   public delegate void VoidCharArrayParamEventHandler(char[] chars);

   /// <summary>
   /// Void out char array parameter event handler.
   /// </summary>
   /// <param name="chars">Characters value.</param>
   [Serializable]
   public delegate void VoidCharArrayParamEventHandlerOut(out char[] chars);

   /// <summary>
   /// Void ref char array parameter event handler.
   /// </summary>
   /// <param name="chars">Characters value.</param>
   [Serializable]
   public delegate void VoidCharArrayParamEventHandlerRef(ref char[] chars);
   /// <summary>
   /// Void char parameter event handler.
   /// </summary>
   /// <param name="chr">Character value.</param>
   [Serializable]
   public delegate void VoidCharParamEventHandler(char chr);

   /// <summary>
   /// Void out char parameter event handler.
   /// </summary>
   /// <param name="chr">Character value.</param>
   [Serializable]
   public delegate void VoidCharParamEventHandlerOut(out char chr);

   /// <summary>
   /// Void ref char parameter event handler.
   /// </summary>
   /// <param name="chr">Character value.</param>
   [Serializable]
   public delegate void VoidCharParamEventHandlerRef(ref char chr);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses a control and returns nothing.
   /// </summary>
   /// <param name="cntrl">Control value.</param>
   [Serializable]
   public delegate void VoidControlParamEventHandler(Control cntrl);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses a data set and returns nothing.
   /// </summary>
   /// <param name="data">DataSet value</param>
   [Serializable, CLSCompliant(false)]
   public delegate void VoidDataSetParamEventHandler(DataSet data);

   /// <summary>
   /// Represents the method that will handle an event that have void outs parameters and uses a data set and returns nothing.
   /// </summary>
   /// <param name="data">DataSet values.</param>
   [Serializable, CLSCompliant(false)]
   public delegate void VoidDataSetParamEventHandlerOut(out DataSet data);

   /// <summary>
   /// Represents the method that will handle an event that have void refs parameters and uses a data set and returns nothing.
   /// </summary>
   /// <param name="data">DataSet values.</param>
   [Serializable, CLSCompliant(false)]
   public delegate void VoidDataSetParamEventHandlerRef(ref DataSet data);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses a data table and returns nothing.
   /// </summary>
   /// <param name="data">DataTable values.</param>
   [Serializable, CLSCompliant(false)]
   public delegate void VoidDataTableParamEventHandler(DataTable data);

   /// <summary>
   /// Represents the method that will handle an event that have void outs parameters and uses a data table and returns nothing.
   /// </summary>
   /// <param name="data">DataTable value.</param>
   [Serializable, CLSCompliant(false)]
   public delegate void VoidDataTableParamEventHandlerOut(out DataTable data);

   /// <summary>
   /// Represents the method that will handle an event that have void refs parameters and uses a data table and returns nothing.
   /// </summary>
   /// <param name="data">DataTable value.</param>
   [Serializable, CLSCompliant(false)]
   public delegate void VoidDataTableParamEventHandlerRef(ref DataTable data);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses string and returns nothing.
   /// </summary>
   /// <param name="str">String value.</param>
   [Serializable]
   public delegate void VoidStringParamEventHandler(string str);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses string out and returns nothing.
   /// </summary>
   /// <param name="str">String value.</param>
   [Serializable]
   public delegate void VoidStringParamEventHandlerOut(out string str);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses string ref and returns nothing.
   /// </summary>
   /// <param name="str">String value.</param>
   [Serializable]
   public delegate void VoidStringParamEventHandlerRef(ref string str);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses string array and returns nothing.
   /// </summary>
   /// <param name="strings">Strings vales.</param>
   [Serializable]
   public delegate void VoidStringArrayParamEventHandler(string[] strings);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses string arrays out and returns nothing.
   /// </summary>
   /// <param name="strings">Strings values.</param>
   [Serializable]
   public delegate void VoidStringArrayParamEventHandlerOut(out string[] strings);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses string array ref and returns nothing.
   /// </summary>
   /// <param name="strings">Strings values.</param>
   [Serializable]
   public delegate void VoidStringArrayParamEventHandlerRef(ref string[] strings);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses string list and returns nothing.
   /// </summary>
   /// <param name="strings">Strings values.</param>
   [Serializable]
   public delegate void VoidStringListParamEventHandler(List<string> strings);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses string lists out and returns nothing.
   /// </summary>
   /// <param name="strings">Strings values.</param>
   [Serializable]
   public delegate void VoidStringListParamEventHandlerOut(out List<string> strings);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses string lists ref and returns nothing.
   /// </summary>
   /// <param name="strings">Strings values.</param>   
   [Serializable]
   public delegate void VoidStringListParamEventHandlerRef(ref List<string> strings);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses two strings and returns nothing.
   /// </summary>
   /// <param name="str1">String value.</param>
   /// <param name="str2">String value.</param>
   [Serializable]
   public delegate void VoidStringStringParamEventHandler(string str1, string str2);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses a string out and a string ref and returns nothing.
   /// </summary>
   /// <param name="str1">String value.</param>
   /// <param name="str2">String reference.</param>
   [Serializable]
   public delegate void VoidStringStringParamEventHandlerOut(out string str1, ref string str2);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses two strings ref and returns nothing.
   /// </summary>
   /// <param name="str1">String reference.</param>
   /// <param name="str2">String reference.</param>
   [Serializable]
   public delegate void VoidStringStringParamEventHandlerRef(ref string str1, ref string str2);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses bool bool and returns nothing.
   /// </summary>
   /// <param name="flag">Boolean value.</param>
   /// <param name="flag2">Boolean value2.</param>
   [Serializable]
   public delegate void VoidBoolBoolParamEventHandler(bool flag, bool flag2);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses bool and returns nothing.
   /// </summary>
   /// <param name="flag">Boolean value.</param>
   [Serializable]
   public delegate void VoidBoolParamEventHandler(bool flag);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses bool out and returns nothing.
   /// </summary>
   /// <param name="flag">Boolean values.</param>
   [Serializable]
   public delegate void VoidBoolParamEventHandlerOut(out bool flag);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses bool ref and returns nothing.
   /// </summary>
   /// <param name="flag">Boolean value.</param>
   [Serializable]
   public delegate void VoidBoolParamEventHandlerRef(ref bool flag);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses bool and string and returns nothing.
   /// </summary>
   /// <param name="flag">Boolean values.</param>
   /// <param name="str">String values.</param>
   [Serializable]
   public delegate void VoidBoolStringParamEventHandler(bool flag, string str);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses integer and returns nothing.
   /// </summary>
   /// <param name="num">Integer values.</param>
   [Serializable]
   public delegate void VoidIntParamEventHandler(int num);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses integer out and returns nothing.
   /// </summary>
   /// <param name="num">Integer values.</param>
   [Serializable]
   public delegate void VoidIntParamEventHandlerOut(out int num);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses integer ref and returns nothing.
   /// </summary>
   /// <param name="num">Integer values.</param>
   [Serializable]
   public delegate void VoidIntParamEventHandlerRef(ref int num);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses integer arrays and returns nothing.
   /// </summary>
   /// <param name="ints">Integers values.</param>
   [Serializable]
   public delegate void VoidIntArrayParamEventHandler(int[] ints);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses integer array of out and returns nothing.
   /// </summary>
   /// <param name="ints">Integers values.</param>
   [Serializable]
   public delegate void VoidIntArrayParamEventHandlerOut(out int[] ints);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses integer array ref and returns nothing.
   /// </summary>
   /// <param name="ints">Integers values.</param>
   [Serializable]
   public delegate void VoidIntArrayParamEventHandlerRef(ref int[] ints);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses integer lists and returns nothing.
   /// </summary>
   /// <param name="ints">Integers values.</param>
   [Serializable]
   public delegate void VoidIntListParamEventHandler(List<int> ints);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses integer lists out and returns nothing.
   /// </summary>
   /// <param name="ints">Integers values.</param>
   [Serializable]
   public delegate void VoidIntListParamEventHandlerOut(out List<int> ints);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses integer lists ref and returns nothing.
   /// </summary>
   /// <param name="ints">Integers values.</param>
   [Serializable]
   public delegate void VoidIntListParamEventHandlerRef(ref List<int> ints);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses integer and string and returns nothing.
   /// </summary>
   /// <param name="num">Integer value.</param>
   /// <param name="str">String value.</param>
   [Serializable]
   public delegate void VoidIntStringParamEventHandler(int num, string str);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses integer and string out and returns nothing.
   /// </summary>
   /// <param name="num">Integer value.</param>
   /// <param name="str">String value.</param>
   [Serializable]
   public delegate void VoidIntStringParamEventHandlerOut(out int num, out string str);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses integer and string ref and returns nothing.
   /// </summary>
   /// <param name="num">Integer value.</param>
   /// <param name="str">String value.</param>
   [Serializable]
   public delegate void VoidIntStringParamEventHandlerRef(ref int num, ref string str);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses long and returns nothing.
   /// </summary>
   /// <param name="num">Long number value.</param>
   [Serializable]
   public delegate void VoidLongParamEventHandler(long num);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses long out and returns nothing.
   /// </summary>
   /// <param name="num">Long number value.</param>
   [Serializable]
   public delegate void VoidLongParamEventHandlerOut(out long num);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses long ref and returns nothing.
   /// </summary>
   /// <param name="num">Long number value.</param>
   [Serializable]
   public delegate void VoidLongParamEventHandlerRef(ref long num);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses long arrays and returns nothing.
   /// </summary>
   /// <param name="longs">Longs values.</param>
   [Serializable]
   public delegate void VoidLongArrayParamEventHandler(long[] longs);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses long arrays out and returns nothing.
   /// </summary>
   /// <param name="longs">Longs values.</param>
   [Serializable]
   public delegate void VoidLongArrayParamEventHandlerOut(out long[] longs);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses long arrays ref and returns nothing.
   /// </summary>
   /// <param name="longs">Longs values.</param>
   [Serializable]
   public delegate void VoidLongArrayParamEventHandlerRef(ref long[] longs);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses long lists and returns nothing.
   /// </summary>
   /// <param name="longs">Longs values.</param>
   [Serializable]
   public delegate void VoidLongListParamEventHandler(List<long> longs);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses long list out and returns nothing.
   /// </summary>
   /// <param name="longs">Longs values.</param>
   [Serializable]
   public delegate void VoidLongListParamEventHandlerOut(out List<long> longs);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses long list ref and returns nothing.
   /// </summary>
   /// <param name="longs">Longs values.</param>
   [Serializable]
   public delegate void VoidLongListParamEventHandlerRef(ref List<long> longs);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses a file and returns nothing.
   /// </summary>
   /// <param name="file">File value.</param>
   [Serializable, CLSCompliant(false)]
   public delegate void VoidSuperFileParamEventHandler(InitZFile file);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses a file out and returns nothing.
   /// </summary>
   /// <param name="file">File value.</param>
   [Serializable, CLSCompliant(false)]
   public delegate void VoidSuperFileParamEventHandlerOut(out InitZFile file);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses a file ref and returns nothing.
   /// </summary>
   /// <param name="file">File value.</param>
   [Serializable, CLSCompliant(false)]
   public delegate void VoidSuperFileParamEventHandlerRef(ref InitZFile file);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses a stored procedure and returns nothing.
   /// </summary>
   /// <param name="sproc">Stored procedure value.</param>
   [Serializable, CLSCompliant(false)]
   public delegate void VoidSqlServerStoredProcedureParamEventHandler(ISqlServerStoredProcedure sproc);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses a stored procedure out and returns nothing.
   /// </summary>
   /// <param name="sproc">Stored procedure value.</param>
   [Serializable, CLSCompliant(false)]
   public delegate void VoidSqlServerStoredProcedureParamEventHandlerOut(out ISqlServerStoredProcedure sproc);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses a stored procedure ref and returns nothing.
   /// </summary>
   /// <param name="sproc">Stored procedure value.</param>
   [Serializable, CLSCompliant(false)]
   public delegate void VoidSqlServerStoredProcedureParamEventHandlerRef(ref ISqlServerStoredProcedure sproc);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses string and integer and returns
   /// nothing.
   /// </summary>
   /// <param name="str">String value.</param>
   /// <param name="num">Integer value.</param>
   [Serializable]
   public delegate void VoidStringIntParamEventHandler(String str, int num);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses string and integer and returns
   /// nothing.
   /// </summary>
   /// <param name="str">String value.</param>
   /// <param name="num">Integer value.</param>
   [Serializable]
   public delegate void VoidStringIntParamEventHandlerOut(out String str, out int num);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses string and integer and returns
   /// nothing.
   /// </summary>
   /// <param name="str">String value.</param>
   /// <param name="num">Integer value.</param>
   [Serializable]
   public delegate void VoidStringIntParamEventHandlerRef(ref String str, ref int num);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses int 64 and string and returns
   /// nothing.
   /// </summary>
   /// <param name="num">Long number value.</param>
   /// <param name="str">String value.</param>
   [Serializable]
   public delegate void VoidInt64StringParamEventHandler(long num, string str);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and accepts an exception.
   /// </summary>
   /// <param name="ex">Exception value.</param>
   [Serializable]
   public delegate void VoidExceptionParamEventHandler(Exception ex);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and accepts an exception out and returns
   /// nothing.
   /// </summary>
   /// <param name="ex">Exception value.</param>
   [Serializable]
   public delegate void VoidExceptionParamEventHandlerOut(out Exception ex);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and accepts an exception ref and returns
   /// nothing.
   /// </summary>
   /// <param name="ex">Exception value.</param>
   [Serializable]
   public delegate void VoidExceptionParamEventHandlerRef(ref Exception ex);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and accepts an exception.
   /// </summary>
   /// <param name="appex">Exception value.</param>
   [Serializable]
   public delegate void VoidAppExceptionParamEventHandler(AppException appex);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and accepts an exception out and returns
   /// nothing.
   /// </summary>
   /// <param name="appex">Exception value.</param>
   [Serializable]
   public delegate void VoidAppExceptionParamEventHandlerOut(out AppException appex);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and accepts an exception ref and returns
   /// nothing.
   /// </summary>
   /// <param name="appex">Exception value.</param>
   [Serializable]
   public delegate void VoidAppExceptionParamEventHandlerRef(ref AppException appex);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses float and returns nothing.
   /// </summary>
   /// <param name="num">Float value.</param>
   [Serializable]
   public delegate void VoidFloatParamEventHandler(float num);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses float out and returns nothing.
   /// </summary>
   /// <param name="num">Float value.</param>
   [Serializable]
   public delegate void VoidFloatParamEventHandlerOut(out float num);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses float ref and returns nothing.
   /// </summary>
   /// <param name="num">Float value.</param>
   [Serializable]
   public delegate void VoidFloatParamEventHandlerRef(ref float num);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses float arrays and returns nothing.
   /// </summary>
   /// <param name="floats">Floats values.</param>
   [Serializable]
   public delegate void VoidFloatArrayParamEventHandler(float[] floats);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses float array of out and returns nothing.
   /// </summary>
   /// <param name="floats">Floats values.</param>
   [Serializable]
   public delegate void VoidFloatArrayParamEventHandlerOut(out float[] floats);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses float array ref and returns nothing.
   /// </summary>
   /// <param name="floats">Floats values.</param>
   [Serializable]
   public delegate void VoidFloatArrayParamEventHandlerRef(ref float[] floats);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses Float lists and returns nothing.
   /// </summary>
   /// <param name="floats">Floats values.</param>
   [Serializable]
   public delegate void VoidFloatListParamEventHandler(List<float> floats);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses float lists out and returns nothing.
   /// </summary>
   /// <param name="floats">Floats values.</param>
   [Serializable]
   public delegate void VoidFloatListParamEventHandlerOut(out List<float> floats);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses float lists ref and returns nothing.
   /// </summary>
   /// <param name="floats">Floats values.</param>
   [Serializable]
   public delegate void VoidFloatListParamEventHandlerRef(ref List<float> floats);

   /// <summary>
   /// Represents the method that will handle an event that returns an item of the given type through an out parameter.
   /// </summary>
   /// <typeparam name="T">The item type.</typeparam>
   /// <param name="item">Item value.</param>
   [Serializable]
   public delegate void VoidToutEventHandler<T>(out T item);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and accepts an info structure event.
   /// </summary>
   /// <param name="info">Info value.</param>
   [Serializable]
   public delegate void VoidEventInfoParamEventHandler(Info info);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and accepts an info structure event.
   /// </summary>
   /// <param name="info">Info values.</param>
   [Serializable]
   public delegate void VoidEventInfoParamEventHandlerOut(out Info info);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and accepts an info structure event.
   /// </summary>
   /// <param name="info">Info values.</param>
   [Serializable]
   public delegate void VoidEventInfoParamEventHandlerRef(ref Info info);


   #region Common Program Delagates
   /// <summary>Represents the method that will handle an event that have void parameters and uses object and returns
   /// nothing.</summary>
   /// <param name="obj">Object value.</param>
   [Serializable]
   public delegate void VoidObjectParamEventHandler(object obj);

   /// <summary>Represents the method that will handle an event that have void parameters and uses object out and returns
   /// nothing.</summary>
   /// <param name="obj">Objects values.</param>
   [Serializable]
   public delegate void VoidObjectParamEventHandlerOut(out object obj);

   /// <summary>Represents the method that will handle an event that have void parameters and uses object ref and returns
   /// nothing.</summary>
   /// <param name="obj">Object values.</param>
   [Serializable]
   public delegate void VoidObjectParamEventHandlerRef(ref object obj);

   /// <summary>Represents the method that will handle an event that have void parameters and uses object array and returns
   /// nothing.</summary>
   /// <param name="vals">Object array.</param>
   [Serializable]
   public delegate void VoidObjectArrayParamEventHandler(Object[] vals);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses object and string and returns
   /// nothing.
   /// </summary>
   /// <param name="obj">Object value.</param>
   /// <param name="str">String value.</param>
   [Serializable]
   public delegate void VoidObjectStringParamEventHandler(object obj, string str);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses object out and string out and returns
   /// nothing.
   /// </summary>
   /// <param name="obj">Object value.</param>
   /// <param name="str">String value.</param>
   [Serializable]
   public delegate void VoidObjectStringParamEventHandlerOut(out object obj, out string str);

   /// <summary>
   /// Represents the method that will handle an event that have void parameters and uses object ref and string ref and returns
   /// nothing.
   /// </summary>
   /// <param name="obj">Object value.</param>
   /// <param name="str">String value.</param>
   [Serializable]
   public delegate void VoidObjectStringParamEventHandlerRef(ref object obj, ref string str);

   #endregion
}
