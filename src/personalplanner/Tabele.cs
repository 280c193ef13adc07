/*
 * Builds an empty DataSet with three tables: objectives; time intervals, each holding a date and
 * day/month/year flags; and name/value configuration. It links objectives to intervals and writes
 * both the schema and the empty data as XML to the file names held in Constants. Each table has an
 * Int32 primary key that numbers itself from 0 in steps of 1 and is read-only.
 */
using System;
using System.Data;
using System.Windows.Forms;

namespace personalplanner
{
    public class Tabele
    {
        public static void CreateDB()
        {
            DataSet set = new DataSet(Constants.DATASET_NAME);
            DataTable tableObjectives = new DataTable(Constants.TABLE_OBJECTIVES);
            // Turning constraints off means that neither the primary keys nor the foreign key
            // added by the relation below are checked on this DataSet.
            set.EnforceConstraints = false;

            DataColumn colID = new DataColumn(Constants.OBJECTIVES_ID);
            colID.DataType = typeof(System.Int32);
            // The first row added gets Id 0, the next 1, then 2, and so on.
            colID.AutoIncrement = true;
            colID.AutoIncrementSeed = 0;
            colID.AutoIncrementStep = 1;
            // ReadOnly stops the auto-assigned Id from being overwritten once a row exists.
            colID.ReadOnly = true;
            tableObjectives.Columns.Add(colID);
            tableObjectives.PrimaryKey = new DataColumn[] { colID };

            DataColumn colText = new DataColumn(Constants.OBJECTIVES_TEXT);
            colText.DataType = typeof(System.String);
            tableObjectives.Columns.Add(colText);

            DataColumn colDescription = new DataColumn(Constants.OBJECTIVES_DESCRIPTION);
            colDescription.DataType = typeof(System.String);
            tableObjectives.Columns.Add(colDescription);

            DataColumn colAccomplished = new DataColumn(Constants.OBJECTIVES_ACCOMPLISHED);
            colAccomplished.DataType = typeof(System.Boolean);
            tableObjectives.Columns.Add(colAccomplished);

            // Holds the Id of the objective's time interval; it has no key of its own and may be
            // left empty.
            DataColumn colTimeInterval_ID = new DataColumn(Constants.OBJECTIVES_TI_ID);
            colTimeInterval_ID.DataType = typeof(System.Int32);
            tableObjectives.Columns.Add(colTimeInterval_ID);

            DataTable tableTimeInterval = new DataTable(Constants.TABLE_TIMEINTERVAL);

            DataColumn colTIID = new DataColumn(Constants.TIMEINTERVAL_ID);
            colTIID.DataType = typeof(System.Int32);
            colTIID.ReadOnly = true;
            colTIID.AutoIncrement = true;
            colTIID.AutoIncrementSeed = 0;
            colTIID.AutoIncrementStep = 1;
            tableTimeInterval.Columns.Add(colTIID);
            tableTimeInterval.PrimaryKey = new DataColumn[] { colTIID };

            DataColumn colDateTime = new DataColumn(Constants.TIMEINTERVAL_DATE);
            colDateTime.DataType = typeof(System.DateTime);
            tableTimeInterval.Columns.Add(colDateTime);

            DataColumn colHasDay = new DataColumn(Constants.TIMEINTERVAL_HASDAY);
            colHasDay.DataType = typeof(System.Boolean);
            tableTimeInterval.Columns.Add(colHasDay);

            DataColumn colHasMonth = new DataColumn(Constants.TIMEINTERVAL_HASMONTH);
            colHasMonth.DataType = typeof(System.Boolean);
            tableTimeInterval.Columns.Add(colHasMonth);

            DataColumn colHasYear = new DataColumn(Constants.TIMEINTERVAL_HASYEAR);
            colHasYear.DataType = typeof(System.Boolean);
            tableTimeInterval.Columns.Add(colHasYear);

            DataTable tableConfig = new DataTable(Constants.TABLE_CONFIG);

            DataColumn colConfigID = new DataColumn(Constants.CONFIG_ID);
            colConfigID.DataType = typeof(System.Int32);
            colConfigID.ReadOnly = true;
            colConfigID.AutoIncrement = true;
            colConfigID.AutoIncrementSeed = 0;
            colConfigID.AutoIncrementStep = 1;
            tableConfig.Columns.Add(colConfigID);
            tableConfig.PrimaryKey = new DataColumn[] { colConfigID };

            DataColumn colConfigPropName = new DataColumn(Constants.CONFIG_PROP_NAME);
            colConfigPropName.DataType = typeof(System.String);
            tableConfig.Columns.Add(colConfigPropName);

            DataColumn colConfigPropValue = new DataColumn(Constants.CONFIG_PROP_VALUE);
            colConfigPropValue.DataType = typeof(System.String);
            tableConfig.Columns.Add(colConfigPropValue);

            // The tables must belong to the same DataSet before a DataRelation can join their
            // columns.
            set.Tables.AddRange(new DataTable[] { tableObjectives, tableTimeInterval, tableConfig });

            // The interval Id is the parent and the objective's interval column is the child. This
            // constructor also creates a unique constraint and a foreign-key constraint.
            DataRelation relation = new DataRelation("rel", colTIID, colTimeInterval_ID);
            set.Relations.Add(relation);
            // AcceptChanges marks the (empty) set as unchanged before it is written out.
            set.AcceptChanges();
            // WriteXmlSchema and WriteXml both create or overwrite their files.
            set.WriteXmlSchema(Constants.XMLSCHEMA_FILE_NAME);
            // The tables have no rows, so this file holds only the root element named after
            // DATASET_NAME.
            set.WriteXml(Constants.XMLDB_FILE_NAME);
           
        }

    }

}
