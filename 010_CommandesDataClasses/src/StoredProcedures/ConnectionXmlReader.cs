/*
 * Forwards every overridden XmlReader member to the wrapped reader, so state, position and names
 * are always that reader's, and only Close adds work, closing the SqlConnection after the reader.
 * Members not overridden, such as the MoveToContent the tests call, come from XmlReader's own code
 * built on these. Once an Execute method hands its connection over, the caller's Close gives that
 * connection back. So does the Dispose of a using block, which calls Close while ReadState is not
 * Closed.
 */
using System.Data.SqlClient;
using System.Xml;

namespace Commandes.DataClasses.StoredProcedures
{
	/// <summary>
	/// The XmlReader of SqlCommand.ExecuteXmlReader, which closes with it the connection that an
	/// Execute method opened for it, as CommandBehavior.CloseConnection does for a SqlDataReader.
	/// </summary>
	internal class ConnectionXmlReader: XmlReader
	{
		private readonly XmlReader Reader;
		/// <summary>
		/// Owned by this wrapper and closed only in Close, so a caller that never closes the reader
		/// keeps the connection out of the pool.
		/// </summary>
		private readonly SqlConnection Connection;

		public ConnectionXmlReader(XmlReader Reader, SqlConnection Connection)
		{
			this.Reader = Reader;
			this.Connection = Connection;
		}

		public override void Close()
		{
			// The reader goes first, since it reads from this connection.
			Reader.Close();
			Connection.Close();
		}

		public override int AttributeCount { get { return Reader.AttributeCount; } }
		public override string BaseURI { get { return Reader.BaseURI; } }
		public override int Depth { get { return Reader.Depth; } }
		public override bool EOF { get { return Reader.EOF; } }
		public override bool IsEmptyElement { get { return Reader.IsEmptyElement; } }
		public override string LocalName { get { return Reader.LocalName; } }
		public override string NamespaceURI { get { return Reader.NamespaceURI; } }
		public override XmlNameTable NameTable { get { return Reader.NameTable; } }
		public override XmlNodeType NodeType { get { return Reader.NodeType; } }
		public override string Prefix { get { return Reader.Prefix; } }
		public override ReadState ReadState { get { return Reader.ReadState; } }
		public override string Value { get { return Reader.Value; } }
		public override string GetAttribute(int i) { return Reader.GetAttribute(i); }
		public override string GetAttribute(string name) { return Reader.GetAttribute(name); }
		public override string GetAttribute(string name, string namespaceURI) { return Reader.GetAttribute(name, namespaceURI); }
		public override string LookupNamespace(string prefix) { return Reader.LookupNamespace(prefix); }
		public override bool MoveToAttribute(string name) { return Reader.MoveToAttribute(name); }
		public override bool MoveToAttribute(string name, string ns) { return Reader.MoveToAttribute(name, ns); }
		public override bool MoveToElement() { return Reader.MoveToElement(); }
		public override bool MoveToFirstAttribute() { return Reader.MoveToFirstAttribute(); }
		public override bool MoveToNextAttribute() { return Reader.MoveToNextAttribute(); }
		public override bool Read() { return Reader.Read(); }
		public override bool ReadAttributeValue() { return Reader.ReadAttributeValue(); }
		public override void ResolveEntity() { Reader.ResolveEntity(); }
	}
}
