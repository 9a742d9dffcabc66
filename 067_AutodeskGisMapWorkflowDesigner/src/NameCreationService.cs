/*
 * Supplies component names and accepts every name: each new name is a fresh GUID string, and
 * validation never rejects a name or throws.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;

namespace Autodesk.Gis.Map.Workflow.Designer
{
	internal class NameCreationService : INameCreationService
	{
		public string CreateName(IContainer container, Type dataType)
		{
            return System.Guid.NewGuid().ToString();
		}

		public bool IsValidName(string name)
		{
			return true;
		}

		public void ValidateName(string name)
		{
		}
	}

}
