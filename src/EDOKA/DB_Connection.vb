' Loads five database connection strings once, in a shared constructor that runs before
' DB_Connection is first used. Each string is the first line of a .cfg file in the folder named by
' the second command-line argument. The strings are stored in Globals and then copied onto the
' Globals connection objects. An exception escaping here reaches callers wrapped in a
' TypeInitializationException.
Option Strict On

Imports System.IO
Imports EDKB01.edokadb

Namespace EDOKA
Public Class DB_Connection

	Shared Sub New()
		Try
			' The argument is joined to the file name with no separator, so it must end in one:
			' "C:\cfg\" gives "C:\cfg\edokaconn.cfg".
			Globals.oread = System.IO.File.OpenText(Globals.args(1) + "edokaconn.cfg")
			
			Globals.sConnectionString_edoka = Globals.oread.ReadLine

			' Only the first line of each file is read, and the message is printed after that
			' read; no database is contacted in this constructor.
			Console.WriteLine("EDOKA_HOST Connected")

			Globals.oread.Close()

			Globals.oread = System.IO.File.OpenText(Globals.args(1) + "edokazvconn.cfg")

			Globals.sConnectionString_ZV = Globals.oread.ReadLine

			Console.WriteLine("EDOKA_ZV Connected")

			Globals.oread.Close()

			Globals.oread = System.IO.File.OpenText(Globals.args(1) + "edokauvmconn.cfg")

			Globals.sConnectionstring_UVM = Globals.oread.ReadLine

			Console.WriteLine("EDOKA_UVM Connected")

			Globals.oread.Close()

			Globals.oread = System.IO.File.OpenText(Globals.args(1) + "edokablconn.cfg")

			Globals.sConnectionstring_BL = Globals.oread.ReadLine

			Console.WriteLine("EDOKA-Banklagernd Connected")

			Globals.oread.Close()

			Globals.oread = System.IO.File.OpenText(Globals.args(1) + "journaleconn.cfg")
			
			Globals.sConnectionString_journale = Globals.oread.ReadLine

			Console.WriteLine("EDOKA_Journale Connected")

			Globals.oread.Close()

			Globals.conn_edoka.sConnectionString = Globals.sConnectionString_edoka
			Globals.conn_journale.sConnectionString = Globals.sConnectionString_journale
			' None of the files read here supplies the ams string, so it is copied from Globals as
			' it already stands.
			Globals.conn_ams.sConnectionString = Globals.sConnectionString_ams
			Globals.conn_zv.sConnectionString = Globals.sConnectionString_ZV
			Globals.conn_uvm.sConnectionString = Globals.sConnectionstring_UVM
			Globals.conn_bl.sConnectionString = Globals.sConnectionstring_BL

		Catch ex As Exception
			Throw (ex)
		End Try
	End Sub
End Class

End Namespace
