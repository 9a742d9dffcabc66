/*
 * Exposes up to twenty-six field-note entries, given to the base class as an array, as separately
 * named properties Note1 through Note26 that carry System.ComponentModel attributes for editing.
 * Each property reads or writes the Note of one entry taken from the base class indexer, with
 * property number N using index N minus one. A read yields null and a write is dropped whenever
 * the indexer returns null for that slot. All twenty-six properties share the same editor and
 * description key and differ only in their ordering value and index.
 */
using System.ComponentModel;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
  /// <summary>
  /// Keeps no fields of its own; every read and write goes through the base class indexer, so the
  /// entries it reaches are whatever the base holds.
  /// </summary>
  internal class SurveyFieldNoteExpBase26 : SurveyFieldNoteExpBase
  {
    /// <summary>
    /// Only hands the array to the base constructor; this class adds no check on the array's length
    /// or contents.
    /// </summary>
    public SurveyFieldNoteExpBase26(SurveyFieldNoteExp[] a)
      : base(a)
    {
    }

    /// <summary>
    /// The ordering value 0 equals the index read below. EditorAttribute names
    /// StringCollectionEditor as the UITypeEditor for this value, and the description uses the key
    /// SurveyFieldNoteDesc, which every property in this class shares.
    /// </summary>
    [PropertyOrder(0)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note1 
    { 
      get 
      { 
        // Index 0 is the first entry; the property name is one-based, so Note1 maps to this[0].
        SurveyFieldNoteExp fieldNoteExp = this[0];
        SurveyProperty note1 = null;
        // A null entry gives a null result instead of a dereference of Note.
        if (fieldNoteExp != null) 
        { 
          note1 = fieldNoteExp.Note; 
        } 
        return note1;
      } 
      set 
      { 
        // The entry is fetched again here rather than kept from the getter, so the write acts on
        // what the indexer returns at the moment of assignment.
        SurveyFieldNoteExp fieldNoteExp = this[0]; 
        // When the slot is null the assigned value is discarded with no signal, and a following
        // read of Note1 still returns null.
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Ordering value 1 and index 1 line up, so Note2 comes directly after Note1 in the ordering.
    /// </summary>
    [PropertyOrder(1)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note2 
    { 
      get 
      { 
        // Note2 maps to the second entry, index 1.
        SurveyFieldNoteExp fieldNoteExp = this[1];
        SurveyProperty note2 = null;
        if (fieldNoteExp != null) 
        { 
          note2 = fieldNoteExp.Note; 
        } 
        return note2;
      } 
      set 
      { 
        // Same null guard as the getter: with no entry at index 1 the write has no effect.
        SurveyFieldNoteExp fieldNoteExp = this[1]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }


    /// <summary>
    /// The ordering value, the index and the property number keep a fixed offset: Note3 uses 2 for
    /// both ordering and index.
    /// </summary>
    [PropertyOrder(2)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note3 
    { 
      get 
      {
        // Index 2 is the third entry; the local starts as null so a missing entry returns null.
        SurveyFieldNoteExp fieldNoteExp = this[2];
        SurveyProperty note3 = null;
        if (fieldNoteExp != null) 
        { 
          note3 = fieldNoteExp.Note; 
        } 
        return note3;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[2]; 
        // A non-null entry receives the value as its Note; nothing else on the entry is touched.
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// For Note4 the ordering value and the index are both 3.
    /// </summary>
    [PropertyOrder(3)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note4 
    { 
      get 
      {
        // Index 3 backs Note4.
        SurveyFieldNoteExp fieldNoteExp = this[3];
        SurveyProperty note4 = null;
        if (fieldNoteExp != null) 
        { 
          note4 = fieldNoteExp.Note; 
        } 
        return note4;
      } 
      set 
      {
        // Looking up index 3 again keeps getter and setter independent; neither relies on state
        // left by the other.
        SurveyFieldNoteExp fieldNoteExp = this[3]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note5 sits at ordering value 4 and reads index 4.
    /// </summary>
    [PropertyOrder(4)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note5 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[4];
        SurveyProperty note5 = null;
        // Only the Note of the entry is read; a null entry skips that read.
        if (fieldNoteExp != null) 
        { 
          note5 = fieldNoteExp.Note; 
        } 
        return note5;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[4]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note6 uses ordering value 6 minus 1, which is 5.
    /// </summary>
    [PropertyOrder(5)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note6 
    { 
      get 
      {
        // Worked example: Note6 gives index 6 - 1 = 5, the sixth entry.
        SurveyFieldNoteExp fieldNoteExp = this[5];
        SurveyProperty note6 = null;
        if (fieldNoteExp != null) 
        { 
          note6 = fieldNoteExp.Note; 
        } 
        return note6;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[5]; 
        // Writes to index 5 follow the same rule as the other setters: a null slot drops the
        // value.
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Ordering value 6 places Note7 seventh.
    /// </summary>
    [PropertyOrder(6)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note7 
    { 
      get 
      {
        // Index 6 is read for Note7.
        SurveyFieldNoteExp fieldNoteExp = this[6];
        SurveyProperty note7 = null;
        if (fieldNoteExp != null) 
        { 
          note7 = fieldNoteExp.Note; 
        } 
        return note7;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[6]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note8 pairs ordering value 7 with index 7.
    /// </summary>
    [PropertyOrder(7)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note8 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[7];
        SurveyProperty note8 = null;
        if (fieldNoteExp != null) 
        { 
          note8 = fieldNoteExp.Note; 
        } 
        return note8;
      } 
      set 
      {
        // The setter for Note8 addresses index 7, the same slot its getter reads.
        SurveyFieldNoteExp fieldNoteExp = this[7]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note9: ordering value 8, index 8.
    /// </summary>
    [PropertyOrder(8)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note9 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[8];
        SurveyProperty note9 = null;
        if (fieldNoteExp != null) 
        { 
          note9 = fieldNoteExp.Note; 
        } 
        return note9;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[8]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note10 has ordering value 9. The ordering values run 0 to 25 across the class with no gaps
    /// or repeats.
    /// </summary>
    [PropertyOrder(9)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note10 
    { 
      get 
      {
        // Index 9 is the tenth entry, matching the one-based number in Note10.
        SurveyFieldNoteExp fieldNoteExp = this[9];
        SurveyProperty note10 = null;
        if (fieldNoteExp != null) 
        { 
          note10 = fieldNoteExp.Note; 
        } 
        return note10;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[9]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note11 uses ordering value and index 10.
    /// </summary>
    [PropertyOrder(10)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note11 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[10];
        SurveyProperty note11 = null;
        if (fieldNoteExp != null) 
        { 
          note11 = fieldNoteExp.Note; 
        } 
        return note11;
      } 
      set 
      {
        // A write to Note11 lands on the entry at index 10 when that entry is non-null.
        SurveyFieldNoteExp fieldNoteExp = this[10]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note12 takes ordering value 11.
    /// </summary>
    [PropertyOrder(11)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note12 
    { 
      get 
      {
        // Index 11 backs Note12.
        SurveyFieldNoteExp fieldNoteExp = this[11];
        SurveyProperty note12 = null;
        if (fieldNoteExp != null) 
        { 
          note12 = fieldNoteExp.Note; 
        } 
        return note12;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[11]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note13 takes ordering value 12.
    /// </summary>
    [PropertyOrder(12)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note13 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[12];
        SurveyProperty note13 = null;
        if (fieldNoteExp != null) 
        { 
          note13 = fieldNoteExp.Note; 
        } 
        return note13;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[12]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note14 takes ordering value 13, one less than its property number.
    /// </summary>
    [PropertyOrder(13)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note14 
    { 
      get 
      {
        // Worked example: Note14 gives index 14 - 1 = 13.
        SurveyFieldNoteExp fieldNoteExp = this[13];
        SurveyProperty note14 = null;
        if (fieldNoteExp != null) 
        { 
          note14 = fieldNoteExp.Note; 
        } 
        return note14;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[13]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note15 takes ordering value 14.
    /// </summary>
    [PropertyOrder(14)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note15 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[14];
        SurveyProperty note15 = null;
        if (fieldNoteExp != null) 
        { 
          note15 = fieldNoteExp.Note; 
        } 
        return note15;
      } 
      set 
      {
        // The write for Note15 goes to index 14.
        SurveyFieldNoteExp fieldNoteExp = this[14]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note16 takes ordering value 15.
    /// </summary>
    [PropertyOrder(15)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note16 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[15];
        SurveyProperty note16 = null;
        if (fieldNoteExp != null) 
        { 
          note16 = fieldNoteExp.Note; 
        } 
        return note16;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[15]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note17 takes ordering value 16.
    /// </summary>
    [PropertyOrder(16)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note17 
    { 
      get 
      {
        // Index 16 backs Note17.
        SurveyFieldNoteExp fieldNoteExp = this[16];
        SurveyProperty note17 = null;
        if (fieldNoteExp != null) 
        { 
          note17 = fieldNoteExp.Note; 
        } 
        return note17;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[16]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note18 takes ordering value 17.
    /// </summary>
    [PropertyOrder(17)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note18 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[17];
        SurveyProperty note18 = null;
        if (fieldNoteExp != null) 
        { 
          note18 = fieldNoteExp.Note; 
        } 
        return note18;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[17]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note19 takes ordering value 18.
    /// </summary>
    [PropertyOrder(18)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note19 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[18];
        SurveyProperty note19 = null;
        if (fieldNoteExp != null) 
        { 
          note19 = fieldNoteExp.Note; 
        } 
        return note19;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[18]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note20 takes ordering value 19.
    /// </summary>
    [PropertyOrder(19)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note20 
    { 
      get 
      {
        // Index 19 is the twentieth entry.
        SurveyFieldNoteExp fieldNoteExp = this[19];
        SurveyProperty note20 = null;
        if (fieldNoteExp != null) 
        { 
          note20 = fieldNoteExp.Note; 
        } 
        return note20;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[19]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note21 takes ordering value 20.
    /// </summary>
    [PropertyOrder(20)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note21 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[20];
        SurveyProperty note21 = null;
        if (fieldNoteExp != null) 
        { 
          note21 = fieldNoteExp.Note; 
        } 
        return note21;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[20]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note22 takes ordering value 21.
    /// </summary>
    [PropertyOrder(21)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note22 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[21];
        SurveyProperty note22 = null;
        if (fieldNoteExp != null) 
        { 
          note22 = fieldNoteExp.Note; 
        } 
        return note22;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[21]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note23 takes ordering value 22.
    /// </summary>
    [PropertyOrder(22)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note23 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[22];
        SurveyProperty note23 = null;
        if (fieldNoteExp != null) 
        { 
          note23 = fieldNoteExp.Note; 
        } 
        return note23;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[22]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note24 takes ordering value 23.
    /// </summary>
    [PropertyOrder(23)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note24 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[23];
        SurveyProperty note24 = null;
        if (fieldNoteExp != null) 
        { 
          note24 = fieldNoteExp.Note; 
        } 
        return note24;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[23]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note25 takes ordering value 24.
    /// </summary>
    [PropertyOrder(24)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note25 
    { 
      get 
      {
        SurveyFieldNoteExp fieldNoteExp = this[24];
        SurveyProperty note25 = null;
        if (fieldNoteExp != null) 
        { 
          note25 = fieldNoteExp.Note; 
        } 
        return note25;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[24]; 
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

    /// <summary>
    /// Note26 is the last property, with ordering value 25. No property here reads beyond index 25,
    /// so entries past the twenty-sixth are not exposed by this class.
    /// </summary>
    [PropertyOrder(25)]
    [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
    public SurveyProperty Note26 
    { 
      get 
      {
        // Index 25 is the highest index any property in this class uses.
        SurveyFieldNoteExp fieldNoteExp = this[25];
        SurveyProperty note26 = null;
        if (fieldNoteExp != null) 
        { 
          note26 = fieldNoteExp.Note; 
        } 
        return note26;
      } 
      set 
      {
        SurveyFieldNoteExp fieldNoteExp = this[25]; 
        // A null entry at index 25 makes this write a no-op, as in every other setter here.
        if (fieldNoteExp != null) 
        { 
          fieldNoteExp.Note = value;
        } 
      } 
    }

  }
}
