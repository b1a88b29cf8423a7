using System;

namespace ValreRa.NetzFrame.Events {

   /// <summary>
   /// Struct Info
   /// </summary>
   [Serializable]
   public struct Info {
      /// <summary>
      /// The e
      /// </summary>
      public EventArgs e;
      /// <summary>
      /// The sender
      /// </summary>
      public object sender;
      /// <summary>
      /// Determines whether the specified <see cref="Info"/> is equal to this instance.
      /// </summary>
      /// <param name="info">The information.</param>
      /// <returns><c>true</c> if the specified <see cref="Info"/> is equal to this instance; otherwise, <c>false</c>.</returns>
      public bool Equals(Info info) {
         // Both fields are compared by reference, since neither type overloads ==. Two distinct
         // EventArgs instances with equal contents are unequal, and two nulls are equal.
         return ((info.sender == this.sender) && (info.e == this.e));
      }
   }
}
