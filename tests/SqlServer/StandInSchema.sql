-- A small schema and seed in the form SQL Server scripts take, for the SQL Server stand-in's own tests.
SET ANSI_NULLS ON
GO
SET QUOTED_IDENTIFIER ON
GO
CREATE TABLE [dbo].[Companies](
	[CompanyId] [int] IDENTITY(1,1) NOT NULL,
	[Name] [nvarchar](100) NOT NULL,
	[Credit] [money] NOT NULL CONSTRAINT [DF_Companies_Credit] DEFAULT ((0)),
	[Enabled] [bit] NOT NULL DEFAULT ((1)),
	[Created] [datetime] NOT NULL DEFAULT (getdate()),
 CONSTRAINT [PK_Companies] PRIMARY KEY CLUSTERED ([CompanyId] ASC)
	WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF) ON [PRIMARY]
) ON [PRIMARY]
GO
CREATE UNIQUE NONCLUSTERED INDEX [IX_Companies_Name] ON [dbo].[Companies] ([Name] ASC)
GO
SET IDENTITY_INSERT [dbo].[Companies] ON
INSERT [dbo].[Companies] ([CompanyId], [Name], [Credit]) VALUES (1, N'Provider', 100.50)
INSERT [dbo].[Companies] ([CompanyId], [Name], [Enabled]) VALUES (5, N'Reseller', 0)
SET IDENTITY_INSERT [dbo].[Companies] OFF
GO
