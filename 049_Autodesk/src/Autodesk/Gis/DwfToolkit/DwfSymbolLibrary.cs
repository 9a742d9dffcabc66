/*
 * Wraps a native symbol library reached through m_pInner, followed by three small helper classes.
 * Each constructor reserves 8 bytes with Module1.@new and builds the library there through an
 * overload of Module1.atu. The other methods convert .NET strings with Module1.agh, call one
 * Module1 function on m_pInner, then free each buffer with Module1.ati. Symbols the library
 * returns are wrapped in DwfSymbol objects that share its native pointers. Close releases the
 * library and nulls m_pInner, so it belongs after every other call.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;

namespace Autodesk.Gis.DwfToolkit
{
	public class DwfSymbolLibrary
	{
		/// <summary>
		/// Null when Module1.@new returned null or after Close; otherwise it points to the block a
		/// constructor allocated, and every method hands it to Module1.
		/// </summary>
		private unsafe DwfSymbolToolkit.SymbolLibrary* m_pInner = null;
		
		public unsafe DwfSymbolLibrary(String dwfFile, String[] requiredResources)
		{							
			char* szDwfFile = Module1.agh(dwfFile);
            char** refs = Module1.agj(requiredResources);
            DwfSymbolToolkit.SymbolLibrary* pMem = (DwfSymbolToolkit.SymbolLibrary*)Module1.@new(8UL);
            DwfSymbolToolkit.SymbolLibrary* pLib = null;
            bool constructed = false;
            try
            {
                if (pMem != null)
                {
                    pLib = Module1.atu(pMem, szDwfFile, refs, (Int32)requiredResources.Length/* resource_count*/);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    Module1.delete(pMem);
                }
            }
			m_pInner = pLib;
			
			//clean-up
			Module1.ati(szDwfFile);	
            Module1.agk(refs);
		}

		/// <summary>
		/// Same allocation and rollback as the constructor above, but atu gets only the file name
		/// and no resource list.
		/// </summary>
		public unsafe DwfSymbolLibrary(String dwfFile)
		{							
			char* szDwfFile = Module1.agh(dwfFile);
            DwfSymbolToolkit.SymbolLibrary* pMem = (DwfSymbolToolkit.SymbolLibrary*)Module1.@new(8UL);
            DwfSymbolToolkit.SymbolLibrary* pLib = null;
            bool constructed = false;
            try
            {
                if (pMem != null)
                {
                    pLib = Module1.atu(pMem, szDwfFile);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    Module1.delete(pMem);
                }
            }
			m_pInner = pLib;
			
			//clean-up
			Module1.ati(szDwfFile);			            
		}

		public unsafe DwfSymbolLibrary()
		{							
            DwfSymbolToolkit.SymbolLibrary* pMem = (DwfSymbolToolkit.SymbolLibrary*)Module1.@new(8UL);
            DwfSymbolToolkit.SymbolLibrary* pLib = null;
            bool constructed = false;
            try
            {
                if (pMem != null)
                {
                    pLib = Module1.atu(pMem);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    Module1.delete(pMem);
                }
            }
			m_pInner = pLib;
		}

        /// <summary>
        /// Passes the converted name to atm on the existing library, with zero for both trailing
        /// arguments.
        /// </summary>
        public unsafe void Read(String pFilename)
		{
            
            char* szDwfFile = Module1.agh(pFilename);
			Module1.atm(m_pInner, szDwfFile, 0L, 0);
            
            Module1.ati(szDwfFile);
			
		}

        public unsafe void Write(String pFilename)
		{
            // Exceptions from the write are printed to the console and then rethrown, so callers
            // get a failure signal.
            char* szDwfFile = null;
            // szDwfFile starts null so the finally frees only a buffer that agh returned; if agh
            // itself throws, there is nothing to release.
            try 
            {
				szDwfFile = Module1.agh(pFilename);
                Module1.atl(m_pInner, szDwfFile);
			} 
			catch (Exception ex) 
			{
				Console.WriteLine(ex.Message);
				throw;
			}
			finally
			{
				// The converted string is freed whether or not atl throws.
				if (szDwfFile != null)
				{
					Module1.ati(szDwfFile);
				}
			}
		}			

        //
        // Summary:
        //     Writes data to the DWF file at the end of the use of this library.      
        //Description:
        //       Close the DWF package.
        public unsafe void Close()
        {
            DwfSymbolToolkit.SymbolLibrary* symLib = m_pInner;
            // Reading into a local and clearing m_pInner after atk means a second Close finds null
            // and skips atk.
            if (symLib != null)
            {
                Module1.atk(symLib);
                m_pInner = null;
            }
        }

		public unsafe void AddSymbol(DwfSymbol dwfSymbol)
		{                 
            // dwfSymbol must not be null, or GetInnerSymbol throws NullReferenceException before
            // att runs; the DwfSymbol's own pointer is left unchanged.
            Module1.att(m_pInner, dwfSymbol.GetInnerSymbol());
		}

		public unsafe void RenameSymbol(String oldSymbolName, String newSymbolName)
		{
			char* szOldName = Module1.agh(oldSymbolName);
            char* szNewName = Module1.agh(newSymbolName);

            Module1.ats(m_pInner, szOldName, szNewName);

			Module1.ati(szOldName);						
            Module1.ati(szNewName);
		}

        //
        // Summary:
        //     Gets the symbol given the symbol name.
        //Description:
        //       Searches the symbol library for a symbol, and returns the symbol instance if it is found.
        public unsafe DwfSymbol GetSymbol(String pSymbolName)
        {
            // Stays null unless atr finds the name; a found symbol is wrapped, not copied, so the
            // DwfSymbol shares atr's pointer, unlike DwfSymbol.FromCopy, which wraps what asn
            // returns.
            DwfSymbol dwfSym = null;
            char* szSymName = Module1.agh(pSymbolName);
            DwfSymbolToolkit.Symbol* temp = Module1.atr(m_pInner, szSymName);
			if (temp != null)
			{
				dwfSym = new DwfSymbol(temp);
			}

            Module1.ati(szSymName);
            return dwfSym;
        }

        //
        // Summary:
        //     Removes a symbol from the dwf file given its name
        //Description:
        //       Removes a symbol from the dwf file if the symbol exists.
        public unsafe void RemoveSymbol(String pSymbolName)
        {
            char* szSymName = Module1.agh(pSymbolName);
            Module1.atq(m_pInner, szSymName);
            Module1.ati(szSymName);
        }

        //
        // Summary:
        //     Gets a collection of all the symbols in the DWF file
        public unsafe ArrayList GetSymbols()
        {
            DwfSymbolToolkit.SymbolIter *pSymIter;
            DwfSymbolToolkit.Symbol *temp;
            ArrayList symList = new ArrayList();

            // atp yields an iterator and each ato call returns the next Symbol pointer, with null
            // ending the walk; for three symbols ato returns three pointers then null, giving
            // three list entries, and an empty library gives an empty list.
            pSymIter = Module1.atp(m_pInner); 
            temp = Module1.ato(pSymIter);
            if (temp != null)
            {  
                do
                {   
                    DwfSymbol dwfsym = new DwfSymbol(temp);                    
                    symList.Add(dwfsym);                    
                    temp = Module1.ato(pSymIter);
                } while (temp != null) ;
            }

            if (pSymIter != null)
            {
               // Once the walk is done, atn is called on the iterator and delete then frees its
               // memory.
               Module1.atn(pSymIter);
               Module1.delete(pSymIter);
            }
            return symList;            
        }
	}

    /// <summary>
    /// Holds four doubles set by the constructor and changeable through the properties; nothing
    /// enforces MinX &lt;= MaxX or MinY &lt;= MaxY.
    /// </summary>
    public class DwfExtent
    {
        public DwfExtent (double minX, double minY, double maxX, double maxY)
        {
            m_dMinX = minX;
            m_dMinY = minY;
            m_dMaxX = maxX;
            m_dMaxY = maxY;
        }

        public double MinX
        {
            get
            {
                return this.m_dMinX;
            }
            set
            {
                this.m_dMinX = value;
            }
        }

        public double MinY
        {
            get
            {
                return this.m_dMinY;
            }
            set
            {
                this.m_dMinY = value;
            }
        }

        public double MaxX
        {
            get
            {
                return this.m_dMaxX;
            }
            set
            {
                this.m_dMaxX = value;
            }
        }

        public double MaxY
        {
            get
            {
                return this.m_dMaxY;
            }
            set
            {
                this.m_dMaxY = value;
            }
        }

        private double m_dMinX = 0.0;
        private double m_dMinY = 0.0;
        private double m_dMaxX = 0.0;
        private double m_dMaxY = 0.0;
    }

    public class DwfUtilities
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public static unsafe bool IsSupportedDwf(String dwf)
        {
            // True only when atv returns exactly 1, so 0, 2 or any other value gives false.
            return (Module1.atv(Module1.agi(dwf)) != 1 ? false : true);
        }
    }

    public class StaticInit
    {   
        public static Int32 Initialize()
        {
            Int32 retVal = 1;//good outcome
            try
            {
                // A returned value replaces the preset 1; a thrown exception prints its message
                // and yields 0, so callers see 0 both for an exception and for a native 0.
                retVal = Module1.__crt_dll_initialize();
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                retVal = 0;
            }
            return retVal;
        }
        
        public static Int32 Terminate()
        {
            Int32 retVal = 1;
            try
            {
                // Mirrors Initialize: the native result passes through unchanged, and an exception
                // becomes 0 after its message is printed.
                retVal = Module1.__crt_dll_terminate();
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                retVal = 0;
            }  
            return retVal;          
        }
    }
}
