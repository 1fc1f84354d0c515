create table userprofile (
  username text primary key,
  PostedInfo integer not null default 0,
  PostedComments integer not null default 0,
  QuariesAnswered integer not null default 0,
  CommentsLikedByOthers integer not null default 0
);
