/*
 * Defines value equality for schemas, with each subclass's Equals(Schema) deciding it, and a
 * document's schema list, which is walked through the document helper's enumerator and searched by
 * name through the helper's lookup.
 */
namespace Dravarel.Adk {
   using System;
   using System.Collections;
   using System.Collections.Generic;
   using Internal;

   public abstract class Schema : IEquatable<Schema> {
      public abstract string Name { get; }
      public abstract bool External { get; }
      public abstract void Delete();
      public abstract bool Equals(Schema other);

      public override bool Equals(object obj) {
         return Equals(obj as Schema);
      }
      public abstract override int GetHashCode();
      public static bool operator ==(Schema left, Schema right) {
         // Casting to object keeps the null checks off this operator: two nulls are equal, one
         // null is not, and otherwise the left operand's Equals decides.
         return ((object)left == null) ? ((object)right == null) : left.Equals(right);
      }
      public static bool operator !=(Schema left, Schema right) {
         return !(left == right);
      }
   }

   public class SchemaCollection : IEnumerable<Schema> {
      Document m_document;
      internal SchemaCollection(Document doc) {
         this.m_document = doc;
      }

      public IEnumerator<Schema> GetEnumerator() {
         // The next schema is read before the current one is yielded; a null schema ends the list.
         SchemaEnumerator schemaEnum = m_document.Helper.SchemaEnumerator();
         Schema schema = schemaEnum.Schema;
         while (schema != null) {
            Schema returned = schema;
            schema = schemaEnum.Next();
            yield return returned;
         }
      }
      IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }

      /// <summary>
      /// The <see cref="Document"/>'s <see cref="Schema"/> with a given name.
      /// </summary>
      public Schema this[string name] {
         get {
            return m_document.Helper.FindSchema(name);
         }
      }

   }

}
