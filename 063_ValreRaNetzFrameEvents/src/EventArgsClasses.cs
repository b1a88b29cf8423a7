using System;

namespace ValreRa.NetzFrame.Events {
   /// <summary>
   /// Class EventArgs.
   /// </summary>
   /// <typeparam name="T">The 1st type parameter.</typeparam>
   public class EventArgs<T>
   : System.EventArgs {
      /// <summary>
      /// The item
      /// </summary>
      private T item = default(T);
      /// <summary>
      /// Gets or sets the value.
      /// </summary>
      /// <value>The value.</value>
      protected T Value {
         // Until a setter runs, this returns default(T), which is null for MessageEventArgs and
         // OEventArgs, because the constructor assigns nothing. Handlers reading Message or O
         // should expect null.
         get { return item; }
         // The value is stored as given, with no checks, so null or empty values are accepted.
         // Both Message and O pass through this one field, so each subclass has exactly one
         // payload.
         set { item = value; }
      }
      /// <summary>
      /// Initializes a new instance of the <see cref="EventArgs{T}"/> class.
      /// </summary>
      public EventArgs()
      : base() {

      }
   }

   /// <summary>
   /// Class MessageEventArgs.
   /// </summary>
   public class MessageEventArgs
   : EventArgs<string> {
      /// <summary>
      /// Gets or sets the message.
      /// </summary>
      /// <value>The message.</value>
      public String Message { get { return Value; } set { Value = value; } }
      /// <summary>
      /// Initializes a new instance of the <see cref="MessageEventArgs"/> class.
      /// </summary>
      public MessageEventArgs()
      : base() {

      } //end MessageEventArgs constructor
   }

   /// <summary>
   /// Class OEventArgs.
   /// </summary>
   public class OEventArgs
   : EventArgs<object> {
      /// <summary>
      /// Gets or sets the object.
      /// </summary>
      /// <value>The object.</value>
      public object O { get { return Value; } set { Value = value; } }
      /// <summary>
      /// Initializes a new instance of the <see cref="OEventArgs"/> class.
      /// </summary>
      public OEventArgs()
      : base() {

      } //end OEventArgs constructor
   }
}
